/*
 * Loads the stored settings of one workstation into the controls of this form. Felder_fuellen
 * first reads the famodullizenzen record keyed "FA" and uses its flags to enable or disable option
 * controls. It then reads the fapreise record for the workstation number in sWSNR to set check
 * boxes, radio buttons, combo boxes and text boxes, and reads up to nine fapreisex rows for the
 * same number to fill numbered controls and printer arrays kept in class fields. Every read goes
 * through the shared buffers in help.BtrvRec: key fields are assigned first, then Read with
 * EqualKey loads the matching record. Afterwards it runs the other Felder_fuellen_ methods, moves
 * a disabled workstation type back to rbDivBueroplatz, and formats the XTextBoxes; an exception
 * stops the fill and is shown in a message box.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using BtLib;
using kalog;
using kahelp;
using kalock;
using Infragistics.Win;
using Pervasive.Data.SqlClient;
using Exception = System.Exception;

namespace KAFAEAPSQL
{
    public partial class formKAFAEAPSQL: Form
    {
        /// <summary>
        /// Fills the form from the stored records for workstation sWSNR. The order of steps
        /// matters: enabled states set from the first record are read again further down, and each
        /// combo value is checked for null right after it is assigned. Errors are not rethrown, so
        /// the caller carries on with a form holding only what was filled before the failing step.
        /// </summary>
        private void Felder_fuellen()
        {
            try
            {
                // Cleared before any record is read, so it is empty even if a read below fails.
                this.xtbFormBonStKop.Text = string.Empty;
                this.Initialize_oJagArrayForm();
                this.uComboEditorDivBetriebe_BetrZuordnung();
                // Keyed read pattern used throughout: the key field is set on the shared record
                // buffer, then Read with EqualKey loads the matching record into that same buffer.
                // The field reads that follow take their values from it.
                help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["fakey"] = "FA";
                help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen].Read(BtLib.Operation.EqualKey);
                // Each flag becomes a bool by way of Int32: 0 gives false and any other number
                // gives true, while a null field converts to 0 and so to false. A non-numeric
                // value throws a FormatException, which lands in the general catch at the end.
                this.rbDivPocketPC.Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodulfunk_ppc"]));
                this.rbDivLiveMonitor.Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodullivemonitor"]));
                this.rbDivOM_DonMax.Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodulfunk_omdonmax"]));
                this.rbDivOM_Sol.Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodulfunk_omsol"]));
                this.rbDivSPh.Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodulfunk_spwp"]));
                // Unlike its neighbours, this flag goes into the field bFunkKreditkarte rather
                // than into a control's Enabled state.
                bFunkKreditkarte = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodulfunkccanschl"]));
                // The Enabled state set here is read again when ucbDivTiGrStatistik.Checked is
                // assigned further down, so this line has to stay ahead of that one.
                this.ucbDivTiGrStatistik.Enabled = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["famodultischgr"]));
                this.bTouchBelegungProBetrieb = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.famodullizenzen]["faartouchprobetrieb"]));
                

                // The fapreise buffer is keyed by the workstation number string sWSNR. The fields
                // read below come from the record this call loads.
                help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapwsnr"] = sWSNR;
                help.BtrvRec[kahelp.clsKahelp.Table.fapreise].Read(BtLib.Operation.EqualKey);
                // int.Parse normalises the displayed number, e.g. "007" becomes "7". A non-numeric
                // sWSNR throws here and ends the fill in the general catch.
                this.xtbWSNR.Text = int.Parse(sWSNR).ToString();
                this.tbWS_Name.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbez"].ToString();
                // Maps the stored workstation type to one radio button. The values 0, 1, 2, 3, 5
                // and 6 each select their button, while 4 or any other value matches no case and
                // leaves the current selection as it was. The enabled check near the end can still
                // move a selection made here to rbDivBueroplatz.
                switch(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapwsart"]))
                {
                    case 0: this.rbDivBueroplatz.Checked = true; break;
                    case 1: this.rbDivKassenplatz.Checked = true; break;
                    case 2:
                    {
                        this.rbDivOM.Checked = true;
                        break;
                    }
                    case 3: this.rbDivPocketPC.Checked = true; break;
                    case 5: this.rbDivLiveMonitor.Checked = true; break;
                    case 6: this.rbDivSPh.Checked = true; break;
                }
                this.ucbDivOM_COM.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapomcom"].ToString();
                // Only 1 and 2 are mapped. Any other value leaves both rbDivOM_DonMax and
                // rbDivOM_Sol unchanged.
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapomart"]) == +1)
                {
                    rbDivOM_DonMax.Checked = true;
                }
                else if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapomart"]) == +2)
                {
                    rbDivOM_Sol.Checked = true;
                }
                this.ucbDivOM_RgAnzVor.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapomrgvorza"]));
                this.ucbDivOM_RgAnzNach.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapomrgnachza"]));
                this.ucbDivOM_RgFormMerken.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapom_rgform_merken"]));
                this.ucbDivOM_RgAnzeigen.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fap_os_rgbutton"]));
                this.xtbDivOM_IniNr.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapgalvoniainix"].ToString();
                // fapombudispsort: 0 clears both sort boxes, 1 checks ucbDivOM_ZI_SortZI and 2
                // checks ucbDivOM_ZI_SortName. For 1 or 2 the other box keeps its earlier state,
                // and any value above 2 changes neither box.
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapombudispsort"]) == 0)
                {
                    this.ucbDivOM_ZI_SortZI.Checked = false;
                    this.ucbDivOM_ZI_SortName.Checked = false;
                }
                else if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapombudispsort"]) == 1)
                    this.ucbDivOM_ZI_SortZI.Checked = true;
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapombudispsort"]) == 2)
                    this.ucbDivOM_ZI_SortName.Checked = true;
                this.ucbDiv_Bonierzeilen.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapomsammelnnachbon"]));
                this.ucbDiv_SammelnArtikelPreis0loeschen.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapsammelnpreis0loe"]));
                this.ucbDiv_SammelnBeilPreis0loeschen.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapsammelnbeilpr0loe"]));
                this.ucbDiv_KarteMerken.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapletztekartemerken"]));
                this.ucbDiv_Lock.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplock"]));
                this.xtbDivOM_Code.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapombdcodestellenx"].ToString();
                this.ucbDivVollbild.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapvollbild"]));
                // fappasswvorgabe feeds two controls. The check box is ticked when its numeric
                // value is nonzero, and the text box shows the same value as text; e.g. 1234 gives
                // a ticked box and the text "1234", while 0 gives an unticked box and "0".
                this.ucbDivPwVorg.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fappasswvorgabe"]));
                this.xtbDivPwVorg.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fappasswvorgabe"].ToString();
                // The stored value is assigned to the combo. If Value then reads back null, the
                // first entry is selected so the combo shows something rather than nothing. The
                // same assign-then-check pattern is repeated for the other combo boxes below.
                this.uceDivBetriebe.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbenr"];
                if (this.uceDivBetriebe.Value == null) uceDivBetriebe.SelectedIndex = 0;
                this.ucbDivGrafikKraeftigeFarben.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapkraeftigefarben"]));
                this.ucbDivGrafikButtonsOhneFarbverlauf.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapschnellearbuttons"]));
                this.ucbDivSB_Loesung.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapsb"]));
                this.ucbDivBonZeilenGross.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbonierungengross"]));
                this.ucbDivRabatt.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprabattproartikel"]));
                this.ucbDivRgDruckVerpfl.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgpflicht"]));
                this.ucbDivRgDruckKein.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgohneausdruck"]));
                this.ucbDivRgDruckFrage.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgfragen"]));
                this.ucbDivRgDruckFrageDuplikat.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fap_rg_frageduplikat"]));
                this.ucbDivRgReKorrStornoRg.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprekorrstornorg"]));
                this.ucbDivRgProArtikel.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgproartikel"]));
                this.ucbDivHauptmaske.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faphauptmaske"]));
                // fapzurueckzu picks one of two radio buttons. Values other than 0 and 1 leave
                // both as they were.
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapzurueckzu"]) == 0) this.rbDivNachBonBedEing.Checked = true;
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapzurueckzu"]) == 1) this.rbDivNachBonTischEing.Checked = true;
                this.ucbDivProgstartBonier.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapautoboniermaske"]));
                this.uceDivBed.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapautobd"];
                if (this.uceDivBed.Value == null) this.uceDivBed.SelectedIndex = 0;
                this.ucbDivAltTab.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapalttab"]));
                // Sort order for one list: 0 and 1 each select a button. The following block does
                // the same with three values, 0, 1 and 2, and any other value leaves the buttons
                // unchanged.
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbonsort"]) == 0) this.rbDivBonSortEingabe.Checked = true;
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbonsort"]) == 1) this.rbDivBonSortKZ.Checked = true;
                this.ucbDivBonSortButtonGang.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapshowbuttongang"]));
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgsort"]) == 0) this.rbDivRgSortEingabe.Checked = true;
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgsort"]) == 1) this.rbDivRgSortKZ.Checked = true;
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprgsort"]) == 2) this.rbDivRgSortWG.Checked = true;
                this.ucbDivBonSofortVerb.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapsofortbon"]));
                this.ucbDivRetrUeberspr.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapretrueberspringen"]));
                this.xtbBedButtons.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbdbuttons"].ToString();
                this.ucbBedButtonsAbmelden.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbdbuttonsrgabmeld"]));
                // An empty faplanrx selects rbDivLagerBed and clears the combo. Any other value
                // selects rbDivLagerNr and is looked up in uceDivLager.
                if (help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplanrx"].ToString() == string.Empty)
                {
                    this.rbDivLagerBed.Checked = true;
                    this.uceDivLager.Value = null;
                }
                else
                {
                    this.rbDivLagerNr.Checked = true;
                        this.uceDivLager.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplanrx"];
                        // No combo entry matches the stored number, so a lasql record is inserted
                        // with that number as lasqlnr and a generated lasqlbez, e.g. 12 gives
                        // "Lager 12". Auswahllisten_fuellen(true) is called before the value is
                        // assigned again, this time converted to Int32.
                        if (this.uceDivLager.Value == null)
                        {
                            help.BtrvRec[kahelp.clsKahelp.Table.lasql]["lasqlnr"] = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplanrx"];
                            help.BtrvRec[kahelp.clsKahelp.Table.lasql]["lasqlbez"] = "Lager " + help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplanrx"];
                            help.BtrvRec[kahelp.clsKahelp.Table.lasql].Write(BtLib.Operation.Insert);
                            Auswahllisten_fuellen(true);
                            this.uceDivLager.Value = Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplanrx"]);
                        }
                }
                this.uceDivLagerRezeptur.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faprezeptnr"];
                if (this.uceDivLagerRezeptur.Value == null) this.uceDivLagerRezeptur.SelectedIndex = 0;                
                this.uceDivKarte.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapkarte"];
                if (this.uceDivKarte.Value == null) this.uceDivKarte.SelectedIndex = 0;
                this.uceDivKarteMenu.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapkartemb"];
                if (this.uceDivKarteMenu.Value == null) this.uceDivKarteMenu.SelectedIndex = 0;
                this.uceDivKarteLager.Value = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapkartela"];
                if (this.uceDivKarteLager.Value == null) this.uceDivKarteLager.SelectedIndex = 0;
                // Checked only when the box was enabled from the famodullizenzen record and the
                // stored flag is nonzero. A disabled box always ends up unchecked, whatever is
                // stored.
                this.ucbDivTiGrStatistik.Checked    =   this.ucbDivTiGrStatistik.Enabled && Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptigrstatistik"]));
                this.ucbPLZ.Checked                 =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapeingabeplz"]));
                this.ucbDivLogBonier.Checked        =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faplogboniersystem"]));
                this.ucbDivBedAbrPW2.Checked        =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbdabrmitcode"]));
                this.ucbMixAndMatch.Checked         =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapmixandmatch"]));
                this.xtbMixAndMatchVariante.Text    =   help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapmixandmatchnr"].ToString();
                // fapshutdown combines two options: 1 checks only ucbShutdown, 2 checks only
                // ucbShutdownRestart, 3 checks both, and 0 or any other value clears both. For
                // example, a stored 3 leaves both boxes ticked.
                switch (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapshutdown"]))
                {
                    default: 
                    {
                        this.ucbShutdown.Checked        =   false;
                        this.ucbShutdownRestart.Checked =   false;
                        break;
                    }
                    case 1:
                    {
                        this.ucbShutdown.Checked        =   true;
                        this.ucbShutdownRestart.Checked =   false;
                        break;
                    }
                    case 2:
                    {
                        this.ucbShutdown.Checked        =   false;
                        this.ucbShutdownRestart.Checked =   true;
                        break;
                    }
                    case 3:
                    {
                        this.ucbShutdown.Checked        =   true;
                        this.ucbShutdownRestart.Checked =   true;
                        break;
                    }
                }                
                this.ucbZimmerbuchen.Checked        =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapzimmerbuchen"]));
                this.ucbAltersabfrage.Checked       =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapaltersabfrage"]));
                this.ucbQuickScan.Checked           =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapquickscan"]));
                // 0 and 1 select one of the two table views. Any other value leaves both radio
                // buttons unchanged.
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptiplan"]) == 0) this.rbTischUebersicht.Checked = true;
                if (Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptiplan"]) == 1) this.rbTischPlan.Checked = true;
                this.ucbTischZiPlan.Checked         =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptiplanzi"]));
                this.xtbTischVorgabe.Text           =   help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapvorgabetinr"].ToString();
                this.uComboEditorTischRaeume.Value  =   help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapvorgaberaumnr"];
                if (this.uComboEditorTischRaeume.Value == null) uComboEditorTischRaeume.SelectedIndex = 0;
                this.ucbTischEingUeberspr.Checked   =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptinrueberspringen"]));
                this.ucbTischGleichZimmer.Checked   =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptischgleichzimmer"]));
                this.ucbTischZuordnTiZi.Checked     =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapautotizizuordnung"]));
                this.ucbTischZuordnZiTi.Checked     =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapautozitizuordnung"]));
                this.ucbTischGleichZimmerTischeingabe.Checked = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptischeingabe"]));

                // faperlaubteraumnrn holds item keys separated by '/', e.g. "1/4/7" splits into
                // "1", "4" and "7". An empty field checks every room item. Otherwise all items are
                // unchecked first, and only those whose key appears in the list are checked again.
                if (help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faperlaubteraumnrn"].ToString() != string.Empty)
                {
                    this.sArrayErlRaumNr = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faperlaubteraumnrn"].ToString().Split('/');
                    if (this.sArrayErlRaumNr.GetLength(0) > 0)
                    {
                        this.ulvTischRaeume.Items.SetCheckState(CheckState.Unchecked);
                        for (int i = 0; i < this.sArrayErlRaumNr.GetLength(0); i++)
                        {
                            // If a key has no matching item, the resulting exception is swallowed
                            // so the remaining keys are still applied. For example, "1/x/7" still
                            // checks items 1 and 7.
                            try { this.ulvTischRaeume.Items[this.sArrayErlRaumNr[i]].CheckState = CheckState.Checked; }
                            catch (Exception) { }
                        }
                    }
                    else
                    {
                        this.ulvTischRaeume.Items.SetCheckState(CheckState.Checked);
                    }
                }
                else
                {
                    this.ulvTischRaeume.Items.SetCheckState(CheckState.Checked);
                }
                // Same scheme for table groups: faperlaubtetigr decides the check states in
                // ulvTischTiGruppen, and an empty field checks them all.
                if (help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faperlaubtetigr"].ToString() != string.Empty)
                {
                    this.sArrayErlTiGr = help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faperlaubtetigr"].ToString().Split('/');
                    if (this.sArrayErlTiGr.GetLength(0) > 0)
                    {
                        this.ulvTischTiGruppen.Items.SetCheckState(CheckState.Unchecked);
                        for (int i = 0; i < this.sArrayErlTiGr.GetLength(0); i++)
                        {
                            try { this.ulvTischTiGruppen.Items[this.sArrayErlTiGr[i]].CheckState = CheckState.Checked; }
                            catch (Exception) { }
                        }
                    }
                    else
                    {
                        this.ulvTischTiGruppen.Items.SetCheckState(CheckState.Checked);
                    }
                }
                else
                {
                    this.ulvTischTiGruppen.Items.SetCheckState(CheckState.Checked);
                }

                this.xtbTischFarbAend.Text      =  help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptischtimeoutfarbe"].ToString();
                this.xtbTischVerlassenMin.Text  =  help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapexit1min"].ToString();
                this.ucbTischAutomLoeschen.Checked  =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapautoloetisch"]));
                this.xtbTischBedAbmeldenMin.Text =  help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapexitbdmanuellmin"].ToString();

                this.ucbFormZwRgMgKZ.Checked        =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapmengenkzzw"]));
                this.ucbFormKommAufBon.Checked      =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapreportkommentardr"]));
                this.ucbFormBonStErl.Checked        =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbonsteuerung"]));
                this.ucbFormBonStErlNurChef.Checked =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapbonsteuerungchef"]));
                this.ucbFormKDispNurGang1sofort.Checked =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapkdispgang1sofort"]));
                this.ucbFormTgBez.Checked           =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["faptgbezaufreport"]));
                // The date is parsed only when the field is non-empty and its integer value is
                // above 0. A value of 0 or an empty field leaves the editor with no value. Because
                // of the ToInt32 test the stored value has to be numeric; help.DatumParsen then
                // turns its string form into the DateTime.
                if (help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapcopydatumkasseoff"].ToString() != string.Empty && Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapcopydatumkasseoff"]) > 0)
                    this.udtFormLetzteOfflKop.DateTime  =   help.DatumParsen(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapcopydatumkasseoff"].ToString());
                else
                    this.udtFormLetzteOfflKop.Value     =   null;
                this.ucbFormA4.Checked              =   Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapausgabea4"]));
                this.tbFormPfadCrw.Text             =   help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fappfadcrw"].ToString();
                // An empty stored path falls back to the fixed default shown here.
                if (this.tbFormPfadCrw.Text == string.Empty) this.tbFormPfadCrw.Text = "C:\\CRW";
                // PadRight(8) pads to at least eight characters, e.g. "ABC" becomes "ABC" followed
                // by five spaces. Longer values are kept whole.
                sDruckerUmlOffline                  =   help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapdruckerkasseoff"].ToString().PadRight(8);
                this.bErsatzdruckerMeldung = Convert.ToBoolean(Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreise]["fapersatzdr_meldung"]));

                // The fapreisex rows share this workstation key and differ only by fapxzeilennr.
                // Only the row number changes inside the loop, so each pass reads row i of the
                // same workstation.
                help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxwsnr"] = sWSNR;
                // Rows 1 to 9 map to array index i - 1, that is 0 to 8, so each of the four
                // printer arrays needs at least nine rows. The numbered controls looked up below
                // must exist under the names built from i.
                for (int i = 1; i <= 9; i++)
                {
                    help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxzeilennr"] = i;
                    // A status of 0 means row i was found. Any other status takes the else branch,
                    // which clears exactly the same controls and array slots, so a missing row
                    // shows empty values.
                    if (help.BtrvRec[kahelp.clsKahelp.Table.fapreisex].Read(BtLib.Operation.EqualKey) == 0)
                    {
                        // Only row 1 carries the limit fields and the first parking printer, and
                        // only row 2 carries the second parking printer.
                        if (i == 1)
                        {
                            this.xtbBonierLimitKZ.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxarkz"].ToString();
                            this.xtbBonierLimitMenge.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxarmenge"].ToString();
                            this.xtbBonierLimitTischVon.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxarkzausnahmetiv"].ToString();
                            this.xtbBonierLimitTischBis.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxarkzausnahmetib"].ToString();
                            this.tbFormBonsParken1.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxparkendrucker"].ToString();
                            this.tbFormBonsParkenBez1.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxparkendruckerbez"].ToString();
                        }
                        if (i == 2)
                        {
                            this.tbFormBonsParken2.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxparkendrucker"].ToString();
                            this.tbFormBonsParkenBez2.Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxparkendruckerbez"].ToString();
                        }
                        // Only rows 1 to 4 have exception range controls on the table tab; e.g. i
                        // = 3 fills xtbTischAusnahmeVon3 and xtbTischAusnahmeBis3. Controls[name]
                        // returns null for an unknown name, which would throw here and end the
                        // fill.
                        if (i <= 4)
                        {
                            this.ultraTabPageControlTisch.Controls["xtbTischAusnahmeVon" + i.ToString()].Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxtiausnahmev"].ToString();
                            this.ultraTabPageControlTisch.Controls["xtbTischAusnahmeBis" + i.ToString()].Text = help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxtiausnahmeb"].ToString();
                        }
                        // The lookup is by name among the direct children of uGroupBoxBonSt, so
                        // tbFormBonSt_1 to tbFormBonSt_9 and their companions must sit directly in
                        // that group box.
                        this.uGroupBoxBonSt.Controls["tbFormBonSt_" + i.ToString()].Text      =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxbonstbez"].ToString();
                        this.uGroupBoxBonSt.Controls["tbFormBonStTiGr_" + i.ToString()].Text  =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxbonsttgnr"].ToString();
                        this.uGroupBoxBonSt.Controls["tbFormBonStLa_" + i.ToString()].Text    =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxbonstlanr"].ToString();
                        this.uGroupBoxBonSt.Controls["tbFormBonStSc_" + i.ToString()].Text    =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxbonstkredit"].ToString();
                        // Printer settings of each row go into class arrays rather than controls.
                        // Here column 0 holds fapxeinzugdrucker as a string and column 1 holds
                        // fapxeinzugmillimeter converted to Int32.
                        oArrayDruckerSeiteneinzug[i - 1, 0] =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxeinzugdrucker"].ToString();
                        oArrayDruckerSeiteneinzug[i - 1, 1] =   Convert.ToInt32(help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxeinzugmillimeter"]);
                        sArrayDruckerAliase[i - 1, 0]       =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxalias"].ToString();
                        sArrayDruckerAliase[i - 1, 1]       =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxaliasdrucker"].ToString();
                        oArrayDruckerErsatz[i - 1, 0]       =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxdruckeroriginal"].ToString();
                        oArrayDruckerErsatz[i - 1, 1]       =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxdruckerersatz"].ToString();
                        // Unlike the other slots, this one keeps the raw field object without
                        // conversion. The else branch stores the int 0 instead.
                        oArrayDruckerErsatz[i - 1, 2]       =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxdruckertimeout"];
                        sArrayDruckerIP[i - 1, 0]           =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxdruckerping"].ToString();
                        sArrayDruckerIP[i - 1, 1]           =   help.BtrvRec[kahelp.clsKahelp.Table.fapreisex]["fapxdruckerping_ip"].ToString();
                    }
                    else
                    {
                        if (i == 1)
                        {
                            this.xtbBonierLimitKZ.Text = string.Empty;
                            this.xtbBonierLimitMenge.Text = string.Empty;
                            this.xtbBonierLimitTischVon.Text = string.Empty;
                            this.xtbBonierLimitTischBis.Text = string.Empty;
                            this.tbFormBonsParken1.Text = string.Empty;
                            this.tbFormBonsParkenBez1.Text = string.Empty;
                        }
                        if (i == 2)
                        {
                            this.tbFormBonsParken2.Text = string.Empty;
                            this.tbFormBonsParkenBez2.Text = string.Empty;
                        }
                        if (i <= 4)
                        {
                            this.ultraTabPageControlTisch.Controls["xtbTischAusnahmeVon" + i.ToString()].Text = string.Empty;
                            this.ultraTabPageControlTisch.Controls["xtbTischAusnahmeBis" + i.ToString()].Text = string.Empty;
                        }
                        this.uGroupBoxBonSt.Controls["tbFormBonSt_" + i.ToString()].Text =        string.Empty;
                        this.uGroupBoxBonSt.Controls["tbFormBonStTiGr_" + i.ToString()].Text =    string.Empty;
                        this.uGroupBoxBonSt.Controls["tbFormBonStLa_" + i.ToString()].Text =      string.Empty;
                        this.uGroupBoxBonSt.Controls["tbFormBonStSc_" + i.ToString()].Text =      string.Empty;
                        // Cleared slots follow the types used in the read branch: string slots
                        // become empty and numeric slots become 0.
                        oArrayDruckerSeiteneinzug[i - 1, 0] = string.Empty;
                        oArrayDruckerSeiteneinzug[i - 1, 1] = 0;
                        sArrayDruckerAliase[i - 1, 0] =       string.Empty;
                        sArrayDruckerAliase[i - 1, 1] =       string.Empty;
                        oArrayDruckerErsatz[i - 1, 0] =       string.Empty;
                        oArrayDruckerErsatz[i - 1, 1] =       string.Empty;
                        oArrayDruckerErsatz[i - 1, 2] = 0;
                        sArrayDruckerIP[i - 1, 0] = string.Empty;
                        sArrayDruckerIP[i - 1, 1] = string.Empty;
                    }
                }
                // Each button turns red when row 1 of its array has a non-empty first column; e.g.
                // an alias stored in row 1 colours btnFormDruckerAlias red. Rows 2 to 9 do not
                // affect the colour. ToString is needed on the object arrays, whose slots hold
                // objects rather than typed strings.
                this.btnFormDruckerSeiteneinzug.ForeColor = oArrayDruckerSeiteneinzug[0,0].ToString() == string.Empty ? this.ForeColor : Color.Red;
                this.btnFormDruckerAlias.ForeColor = sArrayDruckerAliase[0,0] == string.Empty ? this.ForeColor : Color.Red;
                this.btnFormDruckerErsatz.ForeColor = oArrayDruckerErsatz[0,0].ToString() == string.Empty ? this.ForeColor : Color.Red;
                this.btnFormDruckerIP.ForeColor = sArrayDruckerIP[0,0] == string.Empty ? this.ForeColor : Color.Red;
                // Felder_fuellen_Formulare always runs. The other fill methods run only when their
                // bInitialized flag is set, so sections whose flag is false are not filled here.
                this.Felder_fuellen_Formulare();
                if (this.bInitializedPreise) this.Felder_fuellen_Preise();
                if (this.bInitializedSchnittstellen) this.Felder_fuellen_Schnittstellen(false);
                if (this.bInitializedTransfer) Felder_fuellen_Transfer(false);
                if (this.bInitializedCOM) Felder_fuellen_COM();
                // A workstation type selected earlier can still be disabled; e.g. fapwsart 3
                // checks rbDivPocketPC even when famodulfunk_ppc 0 has disabled it. In that case
                // the selection falls back to rbDivBueroplatz.
                if (this.rbDivKassenplatz.Checked && this.rbDivKassenplatz.Enabled == false) this.rbDivBueroplatz.Checked = true;
                if (this.rbDivPocketPC.Checked && this.rbDivPocketPC.Enabled == false) this.rbDivBueroplatz.Checked = true;
                if (this.rbDivOM.Checked && this.rbDivOM.Enabled == false) this.rbDivBueroplatz.Checked = true;
                if (this.rbDivSPh.Checked && this.rbDivSPh.Enabled == false) this.rbDivBueroplatz.Checked = true;
                if (this.rbDivLiveMonitor.Checked && this.rbDivLiveMonitor.Enabled == false) this.rbDivBueroplatz.Checked = true;
                // Runs last so that it sees every text value set above.
                this.XTextBox_alle_formatieren();
            }
            catch (BtLib.Exception bex)
            {
                // Record library errors are caught ahead of the general catch. Both handlers close
                // the splash screen and then show the error for the fapreise table with an OK
                // button, and neither rethrows.
                help.SplashScreenClose();
                help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.fapreise, bex, System.Windows.Forms.MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                help.SplashScreenClose();
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.fapreise, ex, System.Windows.Forms.MessageBoxButtons.OK);
            }
        }                
    }
}
