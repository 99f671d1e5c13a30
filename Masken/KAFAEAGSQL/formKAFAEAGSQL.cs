/*
 * Edits the one company settings row of kafasql through the shared master-data mask and attaches a
 * sub-mask for the kafaxsql extra lines. The constructor registers the key fakey and a long column
 * list, and switches off both creating and deleting rows. It then passes UntermaskeHinzufuegen a
 * delegate that returns a configured child mask. The two read-only properties both derive from
 * bGeaendert: one returns it as is, and the other returns true only when
 * help.Warenwirtschaft_Necta is also true.
 */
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
            // faname is the only column here given a fourth argument of true. The password mask
            // passes the same pair (false, true) for its code and function columns, which its
            // summary also marks as not changed.
            Spalten.Add(new StammdatenSpalte("faname", "Firmenname", false, true));
            Spalten.Add(new StammdatenSpalte("faort", "Ort"));
            Spalten.Add(new StammdatenSpalte("fastaat", "Staat"));
            Spalten.Add(new StammdatenSpalte("fabetrieb", "Betrieb"));
            // 0 keine, 1 Necta, 2 Kost (kahelp liest die Zahl)
            Spalten.Add(new StammdatenSpalte("fawawi", "Warenwirtschaft"));
            // The third argument true goes to the columns that read as switches, such as
            // Lagerverwaltung or GästeSortiert. Value columns such as fawawi, fatinrv, fatinrb and
            // the two Komma columns are added without it.
            Spalten.Add(new StammdatenSpalte("falager", "Lagerverwaltung", true));
            Spalten.Add(new StammdatenSpalte("fainveintragen", "InventurEintragen", true));
            Spalten.Add(new StammdatenSpalte("faarsort", "ArtikelSortiert", true));
            Spalten.Add(new StammdatenSpalte("fagasort", "GästeSortiert", true));
            Spalten.Add(new StammdatenSpalte("fatinrv", "TischNrVon"));
            Spalten.Add(new StammdatenSpalte("fatinrb", "TischNrBis"));
            Spalten.Add(new StammdatenSpalte("fazeiterfassung", "Zeiterfassung", true));
            Spalten.Add(new StammdatenSpalte("faprotmengekomma", "ProtMengeKomma"));
            Spalten.Add(new StammdatenSpalte("faprotbetragkomma", "ProtBetragKomma"));
            // Tagesabschluss (kahelp.TagesabschlussParameter)
            Spalten.Add(new StammdatenSpalte("fatabdabr", "TABedienerabrechnung", true));
            // Of the daily-close columns, only fatabdabrcopies, fataprotokollkette and fataemail
            // are added without the third argument true. The copy count sits directly after its
            // switch fatabdabr.
            Spalten.Add(new StammdatenSpalte("fatabdabrcopies", "TABedAbrAnzahl"));
            Spalten.Add(new StammdatenSpalte("fatabdabrdetails", "TABedAbrDetails", true));
            Spalten.Add(new StammdatenSpalte("fatatagesabdrucken", "TAZahlungsaufstellung", true));
            Spalten.Add(new StammdatenSpalte("fatatibar", "TATiBar", true));
            Spalten.Add(new StammdatenSpalte("fatatibardrucken", "TATiBarDrucken", true));
            Spalten.Add(new StammdatenSpalte("fatabon0", "TABon0", true));
            Spalten.Add(new StammdatenSpalte("fataprotokollkette", "TAProtokollkette"));
            Spalten.Add(new StammdatenSpalte("fatasteuerauswertung", "TASteuerauswertung", true));
            Spalten.Add(new StammdatenSpalte("fatatioffen", "TATischeOffen", true));
            Spalten.Add(new StammdatenSpalte("fatalisteoffeneti", "TAListeOffeneTische", true));
            Spalten.Add(new StammdatenSpalte("fatastornobons", "TAStornobons", true));
            Spalten.Add(new StammdatenSpalte("fatazi", "TAZimmer", true));
            Spalten.Add(new StammdatenSpalte("fataziprorg", "TAZimmerProRg", true));
            Spalten.Add(new StammdatenSpalte("fatabd", "TABediener", true));
            Spalten.Add(new StammdatenSpalte("fatabdeigeneseite", "TABedEigeneSeite", true));
            Spalten.Add(new StammdatenSpalte("fatahideneutral", "TANeutraleAusblenden", true));
            Spalten.Add(new StammdatenSpalte("fataausgprobetrstand", "TAAusgProBetrStand", true));
            Spalten.Add(new StammdatenSpalte("fataverbuchenhotel", "TAVerbuchenHotel", true));
            Spalten.Add(new StammdatenSpalte("fataverbuchenhotelrz", "TAVerbuchenHotelRz", true));
            Spalten.Add(new StammdatenSpalte("fataexportkb", "TAExportKassabuch", true));
            Spalten.Add(new StammdatenSpalte("fataemail", "TAEmail"));
            Spalten.Add(new StammdatenSpalte("fatawghgstandard", "TAWgHgStandard", true));
            Spalten.Add(new StammdatenSpalte("fatarabattrechnungen", "TARabattRechnungen", true));
            Spalten.Add(new StammdatenSpalte("fataausgabesumme0", "TAAusgabeSumme0", true));
            // LogTabelle is Firmenstamm, the same log area the password mask formKAFAUPSQL uses
            // for kafaupsql.
            BtrvTabelle = clsKahelp.Table.Kafa;
            LogTabelle = clsKalog.enumTabellen.Firmenstamm;
            SperrTabelle = clsKalock.enumTabellen.Firmenstamm;
            // With bNeuErlaubt off, this mask sets no Vorgaben key for fakey. The FANR, FAST and
            // FAWAE masks preset their key because they allow a row to be created.
            bNeuErlaubt = false;
            bLoeschenErlaubt = false;

            // The delegate receives the selected kafasql row as firma but never reads it, so every
            // call builds the same child mask. Its key is faxzeilennr alone; no key column links a
            // line to fakey.
            UntermaskeHinzufuegen("Zusatzzeilen", false, delegate (Dictionary<string, object> firma)
            {
                // Untermaske returns the child mask with this caption. The lines below fill in its
                // table, key and columns the same way the constructor does for the parent.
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
                // The child mask gets only a BtrvTabelle. It sets no LogTabelle or SperrTabelle
                // and no database prefix of its own.
                unter.BtrvTabelle = clsKahelp.Table.KafaX;
                return unter;
            });
        }
    }
}
