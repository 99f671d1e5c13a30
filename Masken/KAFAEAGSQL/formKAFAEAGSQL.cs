using System.Collections.Generic;
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAFAEAGSQL
{
    /// <summary>
    /// Allgemeine Einstellungen: die Firmenzeile von kafasql (angelegt mit der Lizenz, hier nur geändert;
    /// Name, Lizenz- und Modulfelder bleiben unberührt) und die Zusatzzeilen kafaxsql.
    /// </summary>
    public class formKAFAEAGSQL : StammdatenMaske
    {
        /// <summary>In dieser Anzeige wurde gespeichert: der Aufrufer liest die Artikeldaten neu.</summary>
        public bool bArtikeldatei2 { get { return bGeaendert; } }
        /// <summary>Gespeichert bei eingeschalteter Warenwirtschaft Necta: ihre Textdateien neu schreiben.</summary>
        public bool bWawiNecta_refresh { get { return bGeaendert && help.Warenwirtschaft_Necta; } }

        public formKAFAEAGSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Allgemeine Einstellungen";
            sTabelle = "kafasql";
            sSchluessel = new string[] { "fakey" };
            Spalten.Add(new StammdatenSpalte("fakey", "Schlüssel"));
            Spalten.Add(new StammdatenSpalte("faname", "Firmenname", false, true));
            Spalten.Add(new StammdatenSpalte("faort", "Ort"));
            Spalten.Add(new StammdatenSpalte("fastaat", "Staat"));
            Spalten.Add(new StammdatenSpalte("fabetrieb", "Betrieb"));
            Spalten.Add(new StammdatenSpalte("fawawi", "Warenwirtschaft", true));
            Spalten.Add(new StammdatenSpalte("falager", "Lagerverwaltung", true));
            Spalten.Add(new StammdatenSpalte("fainveintragen", "InventurEintragen", true));
            Spalten.Add(new StammdatenSpalte("faarsort", "ArtikelSortiert", true));
            Spalten.Add(new StammdatenSpalte("fagasort", "GästeSortiert", true));
            Spalten.Add(new StammdatenSpalte("fatinrv", "TischNrVon"));
            Spalten.Add(new StammdatenSpalte("fatinrb", "TischNrBis"));
            Spalten.Add(new StammdatenSpalte("fazeiterfassung", "Zeiterfassung", true));
            Spalten.Add(new StammdatenSpalte("faprotmengekomma", "ProtMengeKomma"));
            Spalten.Add(new StammdatenSpalte("faprotbetragkomma", "ProtBetragKomma"));
            BtrvTabelle = clsKahelp.Table.Kafa;
            LogTabelle = clsKalog.enumTabellen.Firmenstamm;
            SperrTabelle = clsKalock.enumTabellen.Firmenstamm;
            bNeuErlaubt = false;
            bLoeschenErlaubt = false;

            UntermaskeHinzufuegen("Zusatzzeilen", false, delegate (Dictionary<string, object> firma)
            {
                StammdatenMaske unter = Untermaske("Allgemeine Einstellungen Zusatzzeilen");
                unter.sTabelle = "kafaxsql";
                unter.sSchluessel = new string[] { "faxzeilennr" };
                unter.Spalten.Add(new StammdatenSpalte("faxzeilennr", "ZeilenNr"));
                unter.Spalten.Add(new StammdatenSpalte("faxpseudozimmerv", "PseudozimmerVon"));
                unter.Spalten.Add(new StammdatenSpalte("faxpseudozimmerb", "PseudozimmerBis"));
                unter.Spalten.Add(new StammdatenSpalte("faxbeginnartikel", "BeginnArtikel"));
                unter.Spalten.Add(new StammdatenSpalte("faxendeartikel", "EndeArtikel"));
                unter.Spalten.Add(new StammdatenSpalte("faxminutenproeinheit", "MinutenProEinheit"));
                unter.Spalten.Add(new StammdatenSpalte("faxtoleranz", "Toleranz"));
                unter.Spalten.Add(new StammdatenSpalte("faxdrtext", "Drucktext"));
                unter.BtrvTabelle = clsKahelp.Table.KafaX;
                return unter;
            });
        }
    }
}
