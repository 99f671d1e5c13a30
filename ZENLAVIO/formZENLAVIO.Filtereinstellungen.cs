using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using kahelp;
using Kalog=kalog;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.Misc;

namespace ZENLAVIO
{
    public partial class formZENLAVIO : Form
    {
        // Diese Felder stehen schon (vollständiger) in formZENLAVIO.cs; gebaut wird nur jene Kopie.
#if DOPPELTE_DEKLARATIONEN
        private bool bAusgabeAlsProtKette = false;
        public  static clsKahelp                         help;

        private formZENLAVIOgroup frmGroup;

        private object[]                                 oArrayFilter;

        #region ListViews Deklaration
        private Infragistics.Win.UltraWinListView.UltraListView ulvMotive;
        private Infragistics.Win.UltraWinListView.UltraListView ulvIK;
        private Infragistics.Win.UltraWinListView.UltraListView ulvLager;
        private Infragistics.Win.UltraWinListView.UltraListView ulvZA;
        private Infragistics.Win.UltraWinListView.UltraListView ulvRgArten;
        #endregion

        #region Textboxen Deklartion
        private TextBox tbChipGruppe;
        private TextBox tbChipBenutzerNr;
        private TextBox tbChipPersonalNr;
        private TextBox tbChipSerienNr;
        private TextBox tbChipPreisKat;
        private TextBox tbChipBenutzerKat;
        private TextBox tbChipKostenstelle;
        #endregion

        #region Checkboxen Deklaration
        private UltraCheckEditor ucbChipNurAufwertungen;
        private UltraCheckEditor ucbChipNurAbbuchungen;
        private UltraCheckEditor ucbChipNurGeloeschte;
        private UltraCheckEditor ucbChipNurNichtAbbuchen;
        private UltraCheckEditor ucbChipNurAbbuchen;

        private UltraCheckEditor ucbChipAusgabeArtikel;
        private UltraCheckEditor ucbChipAusgabeArtikelGesamt;
        private UltraCheckEditor ucbChipAusgabeChip;
        private UltraCheckEditor ucbChipAndere_ZA_beruecksichtigen;

        private RadioButton rbKompArtSortNr;
        private RadioButton rbKompArtSortMenge;
        private RadioButton rbKompArtSortBrutto;
        private Button btnKompArtSort;
        private UltraCheckEditor ucbKompArtWE;
        private UltraCheckEditor ucbKompArtEK;
        private UltraCheckEditor ucbKompArtMengentabelle;
        private UltraCheckEditor ucbKompArtZugeordneteArtikel;
        private UltraCheckEditor ucbKompArtAlleArtikel;

        private UltraCheckEditor ucbKompWG_NurSummen_WE;
        private UltraCheckEditor ucbKompWG_NurSummen_EK;
        #endregion

        private List<String> sListKarten;
        private RadioButton rbAusgabeBildschirm;
        private UltraDateTimeEditor udtZeitBis;
        private UltraDateTimeEditor udtZeitVon;
        private UltraComboEditor uceWochentag;
        private UltraCheckEditor ucbUhrzeitAnfangEndeDatum;
        private RadioButton rb2Preisaenderungen;
        private RadioButton rb2Minusbons;
        private RadioButton rb2AlleBons;
        private RadioButton rb2RgPos;
        private RadioButton rb2Sammeltisch;
        private RadioButton rb2Chipgruppen;
        private RadioButton rb2Chipdetails;
        private RadioButton rb2Rg;
        private RadioButton rb2BMF;
        private RadioButton rb2Abverkauf;
        private RadioButton rb2Lager;
        private RadioButton rb2Zimmer;
        private FolderBrowserDialog folderBrowserDialog1;
        private UltraCheckEditor ucb3Schankbediener;
        private UltraCheckEditor ucb3Kredit;
        private UltraCheckEditor ucb3Debit;
        private UltraCheckEditor ucb3Kassenbon;
        private UltraCheckEditor ucb4NurUmsNeutral;
        private UltraCheckEditor ucb4UmsNeutral;
        private UltraCheckEditor ucb4FA;
        private UltraCheckEditor ucb4SC;
        private UltraCheckEditor ucb4NurPauschal;
        private UltraCheckEditor ucb4AI;
        private UltraCheckEditor ucb4KU;
        private UltraCheckEditor ucb4EV;
        private UltraCheckEditor ucb4BR;
        private UltraCheckEditor ucb4VW;
        private UltraCheckEditor ucb4PE;
        private UltraCheckEditor ucb4BS;
        private RadioButton rb5kompWG;
        private RadioButton rb5chron;
        private RadioButton rb5kompArtikel;
        private TextBox tbArtikel;
        private TextBox tbBediener;
        private UltraDropDownButton uDropDownBtnKarten;
        private UltraComboEditor uceLagerVon;
        private TextBox tbBetrieb;
        private TextBox tbWG;
        private TextBox tbTischgruppen;
        private TextBox tbBonRgNr;
        private TextBox tbTisch;
        private TextBox tbCommis;
        private TextBox tbKartei;
        private TextBox tbPreisebene;
        private TextBox tbPreis;
        private TextBox tbKasse;
        private TextBox tbEAN;
        private TextBox tbArtikelKZ;
        private XTextBox.XTextBox xtbStunden;
        private TextBox tbGastnummer;
        private TextBox tbZimmer;
        private UltraComboEditor uceLagerAuf;
        private UltraDropDownButton uDropDownBtnIK;
        private UltraCheckEditor ucb5Diagramm;
        private UltraCheckEditor ucb2Rg_Positionen;
        private UltraCheckEditor ucbUebung;
        private UltraCheckEditor ucb5GrafBeil;
        private RadioButton rb2CC_Kiew;
        private RadioButton rb2Gaeste;
        private UltraCheckEditor ucb2Rg_Namen;
        private RadioButton rb5NurSummen;
        private RadioButton rb2Stornos;
        private TextBox tbWgHaupt;
        private UltraCheckEditor ucb5kompWGgrupp;
        private UltraCheckEditor ucb2Stornogrund;
        private UltraCheckEditor ucb2PLZ_gruppSummen;
#endif

        private void filtereinstellungenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The preset stores this path, so anything longer than 128 characters is refused
            // before the filter list is built.
            if (folderBrowserDialog1.SelectedPath.Length > 128)
            {
                help.log.Show_MessageBox(Kalog.clsKalog.enumTabellen.kapr,
                                         "Pfad für BMF-Journal ist zu lang (max. 128 Stellen)",
                                         MessageBoxButtons.OK,
                                         (bAusgabeAlsProtKette) ? Convert.ToUInt16(5000) : Convert.ToUInt16(0));
                rb2BMF.Focus();

            }
            else
            {
                Boolean bAlleAusgewaehlt     = false;

                //vorhandene Inhalte löschen
                if (oArrayFilter == null)
                    oArrayFilter = new object[86];
                else
                    Array.Clear(oArrayFilter, 0, oArrayFilter.GetLength(0));

                #region der Reihe nach Filterinhalt ins Array kopieren (index verändern / weitere hinzu)!

                oArrayFilter[0]  = udtZeitVon.DateTime;
                oArrayFilter[1]  = udtZeitBis.DateTime;
                oArrayFilter[2] = ucbUhrzeitAnfangEndeDatum.Checked;
                oArrayFilter[3]  = uceWochentag.SelectedIndex;

                oArrayFilter[4]  = tbBediener.Text;
                oArrayFilter[5]  = tbCommis.Text;
                oArrayFilter[6] = ucbUebung.Checked;
                oArrayFilter[7]  = tbArtikel.Text;
                oArrayFilter[8]  = tbArtikelKZ.Text;
                oArrayFilter[9] = tbWG.Text;
                oArrayFilter[10] = tbEAN.Text;
                oArrayFilter[11] = tbTisch.Text;
                oArrayFilter[12] = tbTischgruppen.Text;
                oArrayFilter[13] = tbBonRgNr.Text;
                oArrayFilter[14] = string.Empty;

                if (sListKarten.Count > 0)
                {
                    for (int i = 0; i < sListKarten.Count; i++)
                    {
                        oArrayFilter[14] += sListKarten[i] + Environment.NewLine;
                    }
                    // Removes the trailing Environment.NewLine (two characters on Windows) after
                    // the last card. Example: cards "A","B" give "A\r\nB\r\n" (6 chars), trimmed
                    // to "A\r\nB" (4). This runs only when the list is non-empty, because Remove
                    // with a negative length would throw.
                    oArrayFilter[14] = oArrayFilter[14].ToString().Remove(oArrayFilter[14].ToString().Length - 2);

                    // The check applies to the joined string including separators, so the limit is
                    // reached with fewer cards when the card keys are long.
                    if (oArrayFilter[14].ToString().Length > 256)
                    {
                        help.log.Show_MessageBox(Kalog.clsKalog.enumTabellen.kapr,
                                                 "Es wurden zuviele Karten ausgewählt - Speicherüberschreitung",
                                                 MessageBoxButtons.OK);
                        uDropDownBtnKarten.Focus();
                        // The method returns here without opening the dialog, and oArrayFilter
                        // stays partly filled until the next call clears it.
                        return;
                    }
                }
                
                oArrayFilter[15] = tbKasse.Text;
                oArrayFilter[16] = tbBetrieb.Text;

                #region Lager von
                oArrayFilter[17] = uceLagerVon.Value.ToString();
                #endregion

                #region Lager auf
                oArrayFilter[18] = uceLagerAuf.Value.ToString();
                #endregion

                #region IK bestimmen
                oArrayFilter[19] = string.Empty;

                foreach(Infragistics.Win.UltraWinListView.UltraListViewItem ulvl in ulvIK.Items)
                {
                    // Item 0 is skipped in every list view loop. Only the items from index 1 on
                    // add keys to the filter.
                    if (ulvl.Index == 0)
                        continue;

                    if (ulvl.CheckState == CheckState.Checked)
                    {
                        oArrayFilter[19] += ulvl.Key + Environment.NewLine;
                    }
                }

                // Unlike the card list, this string keeps its trailing newline, so every selected
                // account counts its key plus two characters toward the 256 limit.
                if (oArrayFilter[19].ToString().Length > 256)
                {
                    help.log.Show_MessageBox(Kalog.clsKalog.enumTabellen.kapr,
                                             "Es wurden zuviele Interne Konten ausgewählt - Speicherüberschreitung",
                                             MessageBoxButtons.OK);
                    uDropDownBtnIK.Focus();
                    return;
                }
                #endregion
                
                oArrayFilter[20] = tbPreis.Text;
                oArrayFilter[21] = tbPreisebene.Text;
                oArrayFilter[22] = tbKartei.Text;
                oArrayFilter[23] = tbZimmer.Text;
                oArrayFilter[24] = tbGastnummer.Text;
                oArrayFilter[25] = xtbStunden.Text;

                #region Radioauswahl
                // The checks are independent ifs, so if more than one button were checked, the
                // last matching one would win. When no button is checked, index 26 stays null.
                if (rb2AlleBons.Checked)
                    oArrayFilter[26] = 0;
                if (rb2Minusbons.Checked)
                    oArrayFilter[26] = 1;
                if (rb2Stornos.Checked)
                    oArrayFilter[26] = 2;
                if (rb2Preisaenderungen.Checked)
                    oArrayFilter[26] = 3;
                if (rb2Zimmer.Checked)
                    oArrayFilter[26] = 4;
                if (rb2Sammeltisch.Checked)
                    oArrayFilter[26] = 5;
                if (rb2Lager.Checked)
                    oArrayFilter[26] = 6;
                if (rb2Abverkauf.Checked)
                    oArrayFilter[26] = 7;
                if (rb2Rg.Checked)
                    oArrayFilter[26] = 8;
                if (rb2RgPos.Checked)
                    oArrayFilter[26] = 9;
                if (rb2Chipdetails.Checked)
                    oArrayFilter[26] = 10;
                if (rb2Chipgruppen.Checked)
                    oArrayFilter[26] = 11;
                if (rb2BMF.Checked)
                    oArrayFilter[26] = 12;
                if (rb2CC_Kiew.Checked)
                    oArrayFilter[26] = 13;
                if (rb2Gaeste.Checked)
                    oArrayFilter[26] = 14;
                #endregion

                #region Lager-Auswahl
                oArrayFilter[27] = string.Empty;

                bAlleAusgewaehlt = false;
                foreach(Infragistics.Win.UltraWinListView.UltraListViewItem ulvl in ulvLager.Items)
	            {
                    if (ulvl.Index == 0)
                        continue;

                    if (ulvl.CheckState == CheckState.Unchecked)
                    {
                        // The flag actually means "not all selected". When every storeroom from
                        // index 1 on is checked, the loop never sets it, index 27 stays empty, and
                        // "all" is stored as no restriction.
                        bAlleAusgewaehlt = true;
                        break;
                    }
                }
                if (bAlleAusgewaehlt)
                {
                    foreach (Infragistics.Win.UltraWinListView.UltraListViewItem ulvl in ulvLager.Items)
                    {
                        if (ulvl.Index == 0)
                            continue;

                        if (ulvl.CheckState == CheckState.Checked)
                        {
                            // The keys are joined with a trailing newline and are not trimmed
                            // here.
                            oArrayFilter[27] += ulvl.Key + Environment.NewLine;
                        }
                    }
                }

                oArrayFilter[28] = ucb2Rg_Positionen.Checked;
                oArrayFilter[29] = ucb2Rg_Namen.Checked;
                // These items are read by fixed position, so ulvRgArten must hold at least three
                // items or this line throws.
                oArrayFilter[30] = ulvRgArten.Items[0].CheckState == CheckState.Checked;
                oArrayFilter[31] = ulvRgArten.Items[1].CheckState == CheckState.Checked;
                oArrayFilter[32] = ulvRgArten.Items[2].CheckState == CheckState.Checked;

                oArrayFilter[33] = folderBrowserDialog1.SelectedPath;
                #endregion

                #region ZA-Auswahl
                oArrayFilter[34] = string.Empty;

                bAlleAusgewaehlt = false;
                // This uses the same rule as the storerooms: index 34 stays empty when every item
                // from index 1 on is checked.
                foreach (Infragistics.Win.UltraWinListView.UltraListViewItem ulvl in ulvZA.Items)
                {
                    if (ulvl.Index == 0)
                        continue;

                    if (ulvl.CheckState == CheckState.Unchecked)
                    {
                        bAlleAusgewaehlt = true;
                        break;
                    }
                }

                if (bAlleAusgewaehlt)
                {
                    foreach (Infragistics.Win.UltraWinListView.UltraListViewItem ulvl in ulvZA.Items)
                    {
                        if (ulvl.Index == 0)
                            continue;

                        if (ulvl.CheckState == CheckState.Checked)
                        {
                            oArrayFilter[34] += ulvl.Key + Environment.NewLine;
                        }
                    }
                }
                #endregion

                oArrayFilter[35] = tbChipGruppe.Text;
                oArrayFilter[36] = tbChipBenutzerNr.Text;
                oArrayFilter[37] = tbChipPersonalNr.Text;
                oArrayFilter[38] = tbChipSerienNr.Text;
                oArrayFilter[39] = tbChipPreisKat.Text;
                oArrayFilter[40] = tbChipBenutzerKat.Text;
                oArrayFilter[41] = tbChipKostenstelle.Text;

                #region Chipoptionen
                oArrayFilter[42] = ucbChipNurAufwertungen.Checked;
                oArrayFilter[43] = ucbChipNurAbbuchungen.Checked;
                oArrayFilter[44] = ucbChipNurGeloeschte.Checked;
                oArrayFilter[45] = ucbChipNurNichtAbbuchen.Checked;
                oArrayFilter[46] = ucbChipNurAbbuchen.Checked;

                oArrayFilter[47] = ucbChipAusgabeChip.Checked;
                oArrayFilter[48] = ucbChipAusgabeArtikel.Checked;
                #endregion

                #region od: KompArt Zeitarten
                oArrayFilter[49] = ucb3Kassenbon.Checked;
                oArrayFilter[50] = ucb3Kredit.Checked;
                oArrayFilter[51] = ucb3Debit.Checked;
                oArrayFilter[52] = ucb3Schankbediener.Checked;
                #endregion

                #region od.: RG-Zeitarten
                oArrayFilter[53] = ucb4BS.Checked;
                oArrayFilter[54] = ucb4PE.Checked;
                oArrayFilter[55] = ucb4EV.Checked;
                oArrayFilter[56] = ucb4KU.Checked;
                oArrayFilter[57] = ucb4AI.Checked;
                oArrayFilter[58] = ucb4VW.Checked;
                oArrayFilter[59] = ucb4BR.Checked;
                oArrayFilter[60] = ucb4SC.Checked;
                oArrayFilter[61] = ucb4FA.Checked;

                oArrayFilter[62] = ucb4UmsNeutral.Checked;
                oArrayFilter[63] = ucb4NurUmsNeutral.Checked;
                oArrayFilter[64] = ucb4NurPauschal.Checked;
                #endregion

                #region Radioauswahl speziell
                // Index 65 holds the output mode, with 0 for chronological, 1 for articles, 2 for
                // groups and 3 for totals only.
                if (rb5chron.Checked)
                    oArrayFilter[65] = 0;
                
                if (rb5kompArtikel.Checked)
                    oArrayFilter[65] = 1;
                
                if (rb5kompWG.Checked)
                    oArrayFilter[65] = 2;
                
                if (rb5NurSummen.Checked)
                    oArrayFilter[65] = 3;
                #endregion

                #region KompArt-Kompwg-Sortierung
                // Index 66 holds the sort field in the ones digit and adds 10 for any direction
                // other than "Aufsteigend". Example: sorting by quantity gives 1 ascending and 11
                // otherwise. The comparison depends on the exact button caption text.
                if (rbKompArtSortNr.Checked)
                {
                    if(btnKompArtSort.Text == "Aufsteigend")
                        oArrayFilter[66] = 0;
                    else
                        oArrayFilter[66] = 10;
                }

                if (rbKompArtSortMenge.Checked)
                {
                    if (btnKompArtSort.Text == "Aufsteigend")
                        oArrayFilter[66] = 1;
                    else
                        oArrayFilter[66] = 11;
                }

                if (rbKompArtSortBrutto.Checked)
                {
                    if (btnKompArtSort.Text == "Aufsteigend")
                        oArrayFilter[66] = 2;
                    else
                        oArrayFilter[66] = 12;
                }

                oArrayFilter[67] = ucbKompArtWE.Checked;
                oArrayFilter[68] = ucbKompArtEK.Checked;
                oArrayFilter[69] = ucbKompArtMengentabelle.Checked; 
                
                //compWG    
                oArrayFilter[70] = ucbKompWG_NurSummen_WE.Checked;
                oArrayFilter[71] = ucbKompWG_NurSummen_EK.Checked;

                oArrayFilter[72] = ucb5GrafBeil.Checked;
                oArrayFilter[73] = ucb5Diagramm.Checked;
                
                oArrayFilter[74] = rbAusgabeBildschirm.Checked;
                
                oArrayFilter[75] = ucbChipAndere_ZA_beruecksichtigen.Checked;
                
                oArrayFilter[76] = tbWgHaupt.Text;
                oArrayFilter[77] = ucb5kompWGgrupp.Checked;

                oArrayFilter[78] = ucbKompArtZugeordneteArtikel.Checked;
                
                //Motive-Checkboxen sammeln
                oArrayFilter[79] = string.Empty;

                // Unlike several other lists, the motive keys keep their trailing newline and have
                // no length limit.
                foreach (Infragistics.Win.UltraWinListView.UltraListViewItem ulvi in ulvMotive.Items)
                {
                    if (ulvi.Index == 0)
                        continue;

                    if (ulvi.CheckState == CheckState.Checked)
                    {
                        oArrayFilter[79] += ulvi.Key + Environment.NewLine;
                    }
                }
                oArrayFilter[80] = ucb2Stornogrund.Checked;

                oArrayFilter[81] = ucbKompArtAlleArtikel.Checked;
                #endregion

                oArrayFilter[82] = ucbChipAusgabeArtikelGesamt.Checked;
                oArrayFilter[83] = ucb2PLZ_gruppSummen.Checked;

                //Gruppierungen sammeln
                oArrayFilter[84] = String.Empty;

                foreach (formZENLAVIOgroup.GroupItems gi in frmGroup.GroupCriteria)
                    oArrayFilter[84] += gi.ToString() + Environment.NewLine;

                // The trailing newline is trimmed only when at least one grouping exists, which
                // keeps Remove from running on an empty string.
                if (oArrayFilter[84].ToString() != String.Empty)
                    oArrayFilter[84] = oArrayFilter[84].ToString().Remove(oArrayFilter[84].ToString().Length - 2);
                #endregion

                // This slot is always emptied before the dialog opens.
                oArrayFilter[85] = string.Empty;

                // The dialog receives the array this form holds and not a copy. Any changes it
                // makes to the array are visible here.
                formZENLAVIOfilter filter = new formZENLAVIOfilter(oArrayFilter);
                filter.ShowDialog();

                //Filter laden
                if (filter.iFilterLadenID == 0)
                    return;

                FilterLaden(filter.iFilterLadenID);
            }

            return;
        }
    }
}
