/*
 * Sets up the shared master-data mask for the article table kaarsql and gives each article a
 * sub-mask for its kaarxsql rows. The constructor fills in the columns, key, tables and
 * permissions. The caller then uses form_show, which stores the filter bounds and the caller mode
 * and opens the dialog modally. After each read, NachLesen turns those bounds into grid column
 * filters. In selection mode, the Übernehmen button or a chosen row puts the article number in
 * ReturnValue and closes the form; creating or deleting an article writes an entry to the change
 * file.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAARSQL
{
    /// <summary>
    /// Artikel (kaarsql) mit ihren Zusatzzeilen (kaarxsql: Warengruppe, Lieferant, EK-Preis).
    /// Aus dem Boniersystem und aus dem Wareneingang (formTELDANIA) wird ein Artikel gewählt:
    /// "Übernehmen" oder Doppelklick gibt seine Nummer in ReturnValue zurück.
    /// </summary>
    public class formKAARSQL : StammdatenMaske
    {
        public enum AufrufAus { Unknown, Boniersystem, AArtWare }

        /// <summary>Startmodus des Aufrufers (bis 2: Standard); gilt für jede Artikelmaske.</summary>
        public static bool bStandardModus = true;
        public int iPasswortEbeneAktiv;
        public AufrufAus _AufrufAus = AufrufAus.Unknown;
        /// <summary>Nummer des übernommenen Artikels; 0, wenn keiner übernommen wurde.</summary>
        public int ReturnValue;

        /// <summary>
        /// Filter bounds set by form_show and applied in NachLesen; 0 means no bound on that side.
        /// </summary>
        private int iArtikelNrVon, iArtikelNrBis;
        private string sBezeichnung = string.Empty;
        /// <summary>
        /// Stays hidden unless form_show is called with a caller other than Unknown, so plain
        /// maintenance has no selection button.
        /// </summary>
        private readonly UltraButton uBtnUebernehmen;

        /// <param name="Artikelpflege">true: Artikel anlegen und löschen; false (Wareneingang): nur wählen und ändern.</param>
        public formKAARSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent, bool Artikelpflege)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Artikel";
            sTabelle = "kaarsql";
            sDBPraefix = help.DB_NameEX_AR;
            // arnr alone identifies an article; the sub-mask below uses the pair arxnr plus
            // arxzeilennr, so one article can have several extra rows.
            sSchluessel = new string[] { "arnr" };
            Spalten.Add(new StammdatenSpalte("arnr", "ArtikelNr"));
            Spalten.Add(new StammdatenSpalte("arbez", "Bezeichnung"));
            Spalten.Add(new StammdatenSpalte("arbezlang", "BezeichnungLang"));
            Spalten.Add(new StammdatenSpalte("arzeile2", "Zeile2"));
            Spalten.Add(new StammdatenSpalte("arme", "Mengeneinheit"));
            Spalten.Add(new StammdatenSpalte("arinhalt", "Inhalt"));
            Spalten.Add(new StammdatenSpalte("areinheit", "Einheit"));
            Spalten.Add(new StammdatenSpalte("arlagernr", "LagerNr"));
            Spalten.Add(new StammdatenSpalte("areinkauf", "EinkaufsArtikel", true));
            Spalten.Add(new StammdatenSpalte("arrabattfaehig", "Rabattfähig", true));
            Spalten.Add(new StammdatenSpalte("arinaktiv", "Inaktiv", true));
            BtrvTabelle = clsKahelp.Table.Kaar;
            LogTabelle = clsKalog.enumTabellen.Artikel;
            SperrTabelle = clsKalock.enumTabellen.Artikel;
            Checkfile = clsKahelp.CheckfileModus.Artikel;
            // The same flag controls both creating and deleting, so the goods-receipt caller can
            // only pick and edit articles.
            bNeuErlaubt = Artikelpflege;
            bLoeschenErlaubt = Artikelpflege;
            // Registers kaarxsql with its column arxnr in the base class's LoeschenMit list, next
            // to the article table.
            LoeschenMit.Add(new string[] { help.DB_NameEX_AR + "kaarxsql", "arxnr" });

            // The delegate gets the values of the chosen article row and builds a fresh sub-mask
            // for that article only.
            UntermaskeHinzufuegen("Zusatzzeilen", true, delegate (Dictionary<string, object> artikel)
            {
                StammdatenMaske unter = Untermaske("Zusatzzeilen Artikel " + Convert.ToString(artikel["arnr"]).Trim());
                unter.sTabelle = "kaarxsql";
                unter.sDBPraefix = help.DB_NameEX_AR;
                unter.sSchluessel = new string[] { "arxnr", "arxzeilennr" };
                unter.Spalten.Add(new StammdatenSpalte("arxnr", "ArtikelNr"));
                unter.Spalten.Add(new StammdatenSpalte("arxzeilennr", "ZeilenNr"));
                unter.Spalten.Add(new StammdatenSpalte("arxwgnr", "Warengruppe"));
                unter.Spalten.Add(new StammdatenSpalte("arxlinr", "Lieferant"));
                unter.Spalten.Add(new StammdatenSpalte("arxliarnr", "LiefArtikelNr"));
                unter.Spalten.Add(new StammdatenSpalte("arxliekp", "EKPreis"));
                unter.Spalten.Add(new StammdatenSpalte("arxexporttofil", "Filiale"));
                unter.BtrvTabelle = clsKahelp.Table.KaarX;
                // A default for new extra rows, so each row added here takes the parent's article
                // number.
                unter.Vorgaben["arxnr"] = artikel["arnr"];
                return unter;
            });
            uBtnUebernehmen = KnopfHinzufuegen("Übernehmen", delegate (object sender, EventArgs e) { Uebernehmen(ultraGrid1.ActiveRow); });
            uBtnUebernehmen.Visible = false;
        }

        /// <summary>
        /// Zeigt die Artikel (modal). ArtikelNrVon/-Bis (0: ohne Grenze) und Bezeichnung (leer: alle)
        /// filtern die Liste; aus dem Boniersystem und dem Wareneingang kann ein Artikel übernommen werden.
        /// </summary>
        public void form_show(AufrufAus Aufruf, int ArtikelNrVon, int ArtikelNrBis, string Bezeichnung)
        {
            _AufrufAus = Aufruf;
            iArtikelNrVon = ArtikelNrVon;
            iArtikelNrBis = ArtikelNrBis;
            sBezeichnung = Bezeichnung ?? string.Empty;
            // Reset on every call, so a dialog closed without a choice returns 0 and not an
            // earlier article.
            ReturnValue = 0;
            uBtnUebernehmen.Visible = Aufruf != AufrufAus.Unknown;
            ShowDialog();
        }

        protected override void NachLesen()
        {
            ColumnFiltersCollection filter = ultraGrid1.DisplayLayout.Bands[0].ColumnFilters;
            // Clearing first is needed because the form can be shown again with other bounds, and
            // old conditions would otherwise stay in place.
            filter.ClearAllFilters();
            // Columns are looked up by header, because the header is the query column name (AS
            // ArtikelNr).
            int iNr = ultraGrid1.DisplayLayout.Bands[0].Columns["ArtikelNr"].Index;
            // Example: Von 100 and Bis 0 add only "≥ 100", so every article from 100 upward is
            // shown.
            if (iArtikelNrVon > 0) filter[iNr].FilterConditions.Add(FilterComparisionOperator.GreaterThanOrEqualTo, iArtikelNrVon);
            if (iArtikelNrBis > 0) filter[iNr].FilterConditions.Add(FilterComparisionOperator.LessThanOrEqualTo, iArtikelNrBis);
            // Matches any part of the description, so "Cola" also finds "Cola Zero".
            if (sBezeichnung != string.Empty)
                filter[ultraGrid1.DisplayLayout.Bands[0].Columns["Bezeichnung"].Index].FilterConditions.Add(FilterComparisionOperator.Contains, sBezeichnung);
        }

        protected override void ZeileGewaehlt(UltraGridRow row)
        {
            // Without a selecting caller, choosing a row keeps the base behaviour; otherwise the
            // choice becomes a selection.
            if (_AufrufAus == AufrufAus.Unknown) base.ZeileGewaehlt(row);
            else Uebernehmen(row);
        }

        private void Uebernehmen(UltraGridRow row)
        {
            // The button can be pressed with no active row; ReturnValue then stays 0 and the
            // dialog stays open.
            if (row == null || row.Index < 0)
            {
                Meldung("Bitte einen Artikel auswählen");
                return;
            }
            // Read from the grid cell under its header name, which must match the header given in
            // the constructor.
            ReturnValue = Convert.ToInt32(row.Cells["ArtikelNr"].Value);
            Close();
        }

        // Änderungsdatei der Stammdaten: Satzart 1 Artikel angelegt, 2 Artikel gelöscht
        protected override void NachSpeichern(Dictionary<string, object> werte, bool bNeu)
        {
            // Only new articles are recorded; saving changes to an existing article writes nothing
            // here.
            if (bNeu) help.Write_StammdatenAend_Ins_Del(Convert.ToInt32(werte["arnr"]), Convert.ToString(werte["arbez"]).Trim(), 1);
        }

        protected override void NachLoeschen(Dictionary<string, object> werte)
        {
            // The description is trimmed, as on insert, so both record types carry the same form
            // of the name.
            help.Write_StammdatenAend_Ins_Del(Convert.ToInt32(werte["arnr"]), Convert.ToString(werte["arbez"]).Trim(), 2);
        }
    }
}
