/*
 * Keeps the report option panels consistent with each other. A report-type choice in group 2 runs
 * rb2_CheckedChanged, which first calls ResetControlsEnabled to restore a baseline and then
 * disables what that type does not use. ResetGruppierung then derives a grouping mode from the
 * checked report type and layout and hands it to frmGroup. The layout handlers in group 5 re-run
 * the report-type handler, so layout-dependent settings are recomputed. The fields rb2Aktuell and
 * rb5Aktuell remember the previously checked buttons, so grouping is only reset when the mode can
 * change. The check-editor handlers enforce dependencies between related filter boxes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace ZENLAVIO
{
    public partial class formZENLAVIO : Form
    {
        /// <summary>
        /// Takes the report-type button that is now checked. It is called by the CheckedChanged
        /// events and also directly by rb5chron_CheckedChanged. Each branch only lists what differs
        /// from the baseline that ResetControlsEnabled sets.
        /// </summary>
        private void rb2_CheckedChanged(object sender, EventArgs e)
        {
            // CheckedChanged fires both for the button that loses its check and for the one that
            // gains it, so only the newly checked button continues and the reset runs once per
            // switch.
            if (!((RadioButton)sender).Checked) return;

            // Without this reset, controls disabled for the previously selected report type would
            // stay disabled, because no branch re-enables what another branch turned off.
            ResetControlsEnabled();

            if(sender == rb2AlleBons || sender == rb2Minusbons ||
               sender == rb2Stornos  || sender == rb2Preisaenderungen)
            {
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                tbGastnummer.Enabled = false;
                tbZimmer.Enabled = false;

                // These dropdowns are switched off by the rb2Lager or rb2RgPos branches and are
                // not restored by ResetControlsEnabled, so they are re-enabled here to match the
                // checked layout.
                if (rb5kompArtikel.Checked)
                    uDropDownBtn5kompArt.Enabled = true;
                if (rb5kompWG.Checked || rb5NurSummen.Checked)
                    uDropDownBtn5kompWG_NurSummen.Enabled = true;

                // ResetControlsEnabled leaves the storno reason disabled, so it is only usable for
                // stornos in the chronological layout.
                if (sender == rb2Stornos)
                    ucb2Stornogrund.Enabled = rb5chron.Checked;
                // All four bon types map to the same grouping mode, so switching among them keeps
                // the user's grouping. It is reset only when coming from another type, and not on
                // the first selection, when rb2Aktuell is still null.
                if (rb2Aktuell != null && rb2Aktuell != rb2AlleBons && 
                    rb2Aktuell != rb2Minusbons && rb2Aktuell != rb2Stornos && 
                    rb2Aktuell != rb2Preisaenderungen)
                    ResetGruppierung();
            }
            else if(sender == rb2Zimmer)
            {
                // Offline is unchecked as well as disabled, so it cannot stay set while greyed
                // out.
                ucbOffline.Enabled = false;
                ucbOffline.Checked = false;
                uDropDownBtnIK.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                // Group 4 itself stays enabled; only its individual boxes are disabled, and
                // ResetControlsEnabled re-enables them one by one.
                ucb4BS.Enabled = false;
                ucb4PE.Enabled = false;
                ucb4EV.Enabled = false;
                ucb4KU.Enabled = false;
                ucb4AI.Enabled = false;
                ucb4VW.Enabled = false;
                ucb4BR.Enabled = false;
                ucb4SC.Enabled = false;
                ucb4FA.Enabled = false;

                if (rb5kompArtikel.Checked)
                    uDropDownBtn5kompArt.Enabled = true;
                if (rb5kompWG.Checked || rb5NurSummen.Checked)
                    uDropDownBtn5kompWG_NurSummen.Enabled = true;

                // Room reports have their own grouping modes, so the grouping is always rebuilt
                // when this type is selected.
                ResetGruppierung();
            }
            else if(sender == rb2Sammeltisch) 
            {
                uDropDownBtnIK.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                tbGastnummer.Enabled = false;
                tbZimmer.Enabled = false;
                ucb4BS.Enabled = false;
                ucb4PE.Enabled = false;
                ucb4EV.Enabled = false;
                ucb4KU.Enabled = false;
                ucb4AI.Enabled = false;
                ucb4VW.Enabled = false;
                ucb4BR.Enabled = false;
                ucb4SC.Enabled = false;
                ucb4FA.Enabled = false;

                if (rb5kompArtikel.Checked)
                    uDropDownBtn5kompArt.Enabled = true;
                if (rb5kompWG.Checked || rb5NurSummen.Checked)
                    uDropDownBtn5kompWG_NurSummen.Enabled = true;

                ResetGruppierung();
            }
            else if(sender == rb2Lager)
            {
                ucbOffline.Enabled = false;
                ucbOffline.Checked = false;
                // The storage dropdown is enabled only for this type, and the labels are renamed
                // here; ResetControlsEnabled restores both for every other type.
                uDropDownBtnLager.Enabled = true;
                tbCommis.Enabled = false;
                tbArtikelKZ.Enabled = false;
                tbWgHaupt.Enabled = false;
                tbWG.Enabled = false;
                tbEAN.Enabled = false;
                tbTisch.Enabled = false;
                uDropDownBtnKartei.Enabled = false;
                tbTischgruppen.Enabled = false;
                tbBonRgNr.Enabled = false;
                uDropDownBtnKarten.Enabled = false;
                ulblLagerVon.Text = "Lager von";
                ulblLagerAuf.Text = "bis";
                uDropDownBtnIK.Enabled = false;
                tbPreis.Enabled = false;
                tbPreisebene.Enabled = false;
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                tbZimmer.Enabled = false;
                tbGastnummer.Enabled = false;
                ucbStundenintervall.Checked = false;
                ucbStundenintervall.Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                uDropDownBtn5kompArt.Enabled = false;
                // The WG and sums-only layouts are not offered for storage. If one of them was
                // selected, the chronological layout is selected instead, so that no disabled
                // radio button stays checked.
                rb5kompWG.Enabled = false;
                rb5NurSummen.Enabled = false;
                if (rb5kompWG.Checked || rb5NurSummen.Checked)
                    rb5chron.Checked = true;

                ResetGruppierung();
            }
            else if(sender == rb2Rg)
            {
                ulblBonRgNr.Text = "Rg-Nummer";
                ucb2Rg_Positionen.Enabled = true;
                ucb2Rg_Namen.Enabled = true;
                uDropDownBtnZA.Enabled = true;
                // The article and group filters follow the positions option.
                // ucb2Rg_Positionen_CheckedChanged keeps them in sync later while the invoice
                // report stays selected.
                tbArtikel.Enabled = ucb2Rg_Positionen.Checked;
                tbArtikelKZ.Enabled = false;
                tbWgHaupt.Enabled = ucb2Rg_Positionen.Checked;
                tbWG.Enabled = ucb2Rg_Positionen.Checked;
                tbEAN.Enabled = false;
                uDropDownBtnKarten.Enabled = false;
                tbPreisebene.Enabled = false;
                uDropDownBtnIK.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                // The turnover-neutral options are disabled individually, although group 4 stays
                // enabled.
                ucb4UmsNeutral.Enabled = false;
                ucb4NurUmsNeutral.Enabled = false;
                ucb4NurPauschal.Enabled = false;
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }
            else if(sender == rb2Chipdetails)
            {
                ulblBonRgNr.Text = "Rg-Nummer";
                // The chip dropdown is enabled for this report type and for rb2Chipgruppen; the
                // baseline keeps it off for all other types.
                uDropDownBtnChip.Enabled = true;
                tbArtikel.Enabled = false;
                tbArtikelKZ.Enabled = false;
                tbWgHaupt.Enabled = false;
                tbWG.Enabled = false;
                tbEAN.Enabled = false;
                uDropDownBtnKarten.Enabled = false;
                tbPreisebene.Enabled = false;
                uDropDownBtnIK.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                ucbStundenintervall.Checked = false;
                ucbStundenintervall.Enabled = false;
                tbGastnummer.Enabled = false;
                tbZimmer.Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }
            else if(sender == rb2Chipgruppen)
            {
                ulblBonRgNr.Text = "Rg-Nummer";
                uDropDownBtnChip.Enabled = true;
                tbEAN.Enabled = false;
                // Unlike chip details, the chip-group report keeps the article and group filters
                // enabled but disables the price.
                tbPreis.Enabled = false;
                tbPreisebene.Enabled = false;
                uDropDownBtnIK.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                ucbStundenintervall.Checked = false;
                ucbStundenintervall.Enabled = false;
                tbGastnummer.Enabled = false;
                tbZimmer.Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }
            else if(sender == rb2RgPos)
            {
                ulblBonRgNr.Text = "Rg-Nummer";
                uDropDownBtnRgArten.Enabled = true;
                // At least one of the first three invoice types must stay checked; if none is, the
                // first is checked. This indexing needs ulvRgArten to hold at least three items.
                if (ulvRgArten.Items[0].CheckState == CheckState.Unchecked &&
                    ulvRgArten.Items[1].CheckState == CheckState.Unchecked &&
                    ulvRgArten.Items[2].CheckState == CheckState.Unchecked)
                {
                    ulvRgArten.Items[0].CheckState = CheckState.Checked;
                }
                uDropDownBtnZA.Enabled = true;
                uDropDownBtnIK.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                ucbStundenintervall.Checked = false;
                ucbStundenintervall.Enabled = false;
                ucb2PLZ_gruppSummen.Checked = false;
                ucb2PLZ_gruppSummen.Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                // The chronological layout is not offered here. If it was selected, article
                // compression is selected instead, and both compression dropdowns are then
                // disabled regardless.
                rb5chron.Enabled = false;
                if (rb5chron.Checked)
                    rb5kompArtikel.Checked = true;
                uDropDownBtn5kompArt.Enabled = false;
                uDropDownBtn5kompWG_NurSummen.Enabled = false;

                ResetGruppierung();
            }
            else if(sender == rb2Gaeste)
            {
                tbArtikel.Enabled = false;
                tbArtikelKZ.Enabled = false;
                tbWgHaupt.Enabled = false;
                tbWG.Enabled = false;
                tbEAN.Enabled = false;
                tbBonRgNr.Enabled = false;
                uDropDownBtnKarten.Enabled = false;
                ucbKarten.Enabled = false;
                uceLagerVon.Enabled = false;
                uceLagerAuf.Enabled = false;
                uDropDownBtnIK.Enabled = false;
                tbPreis.Enabled = false;
                tbPreisebene.Enabled = false;
                tbKartei.Enabled = false;
                uDropDownBtnKartei2.Enabled = false;
                uDropDownBtnMotive.Enabled = false;
                tbZimmer.Enabled = false;
                tbGastnummer.Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                // Besides disabling group 4, every check editor inside it is unchecked.
                // ResetControlsEnabled only re-enables these boxes and does not check them again.
                foreach (var c in uGroupBoxAuswahl4.Controls)
                {
                    if (c is UltraCheckEditor)
                        ((UltraCheckEditor)c).Checked = false;
                }
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }
            else if (sender == rb2BMF)
            {
                ucbOffline.Enabled = false;
                ucbOffline.Checked = false;
                btnBMF_Explorer.Enabled = true;
                ucbStundenintervall.Checked = false;
                // Only the date range stays enabled in group 1. Every other child of the group is
                // disabled, including ones that ResetControlsEnabled just enabled.
                foreach (var c in uGroupBoxAuswahl1.Controls)
                    if (((Control)c) != udtDatumVon && ((Control)c) != udtDatumBis)
                        ((Control)c).Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }
            else if (sender == rb2CC_Kiew)
            {
                ucbOffline.Enabled = false;
                ucbOffline.Checked = false;

                ucbStundenintervall.Checked = false;
                // This type keeps the date range, the times and the start/end-time option, and
                // disables the rest of group 1.
                foreach (var c in uGroupBoxAuswahl1.Controls)
                    if (((Control)c) != udtDatumVon && ((Control)c) != udtDatumBis && ((Control)c) != udtZeitVon &&
                        ((Control)c) != udtZeitBis && ((Control)c) != ucbUhrzeitAnfangEndeDatum)
                    {
                        ((Control)c).Enabled = false;
                    }
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }
            else if (sender == rb2Abverkauf)
            {
                ucbOffline.Enabled = false;
                ucbOffline.Checked = false;
                // This type keeps only the date range and the article filter in group 1.
                foreach (var c in uGroupBoxAuswahl1.Controls)
                    if (((Control)c) != udtDatumVon && ((Control)c) != udtDatumBis && ((Control)c) != tbArtikel)
                        ((Control)c).Enabled = false;
                uGroupBoxAuswahl3.Enabled = false;
                uGroupBoxAuswahl4.Enabled = false;
                uGroupBoxAuswahl5.Enabled = false;

                ResetGruppierung();
            }

            // Stored after the branches, so the bon-group check above compares against the
            // previously selected type.
            rb2Aktuell = (RadioButton)sender;
        }

        /// <summary>
        /// The fields follow the positions option only while the invoice report is checked; for
        /// other types rb2_CheckedChanged decides their state.
        /// </summary>
        private void ucb2Rg_Positionen_CheckedChanged(object sender, EventArgs e)
        {
            if (rb2Rg.Checked)
            {
                tbArtikel.Enabled = ucb2Rg_Positionen.Checked;
                tbWG.Enabled = ucb2Rg_Positionen.Checked;
                tbWgHaupt.Enabled = ucb2Rg_Positionen.Checked;
            }
        }

        /// <summary>
        /// Kredit requires Kassenbon, and Schankbediener excludes Kassenbon. So checking this box
        /// clears Schankbediener, and unchecking it clears Kredit.
        /// </summary>
        private void ucb3Kassenbon_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).Checked)
            {
                ucb3Schankbediener.Checked = false;
            }
            else 
            {
                ucb3Kredit.Checked = false;
            }
        }

        /// <summary>
        /// Schankbediener requires Debit, and Kredit excludes Debit. So checking this box clears
        /// Kredit, and unchecking it clears Schankbediener.
        /// </summary>
        private void ucb3Debit_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).Checked)
            {
                ucb3Kredit.Checked = false;
            }
            else
            {
                ucb3Schankbediener.Checked = false;
            }
        }

        /// <summary>
        /// Kredit forces Kassenbon on and clears Debit and Schankbediener. Unchecking Kredit
        /// changes nothing else.
        /// </summary>
        private void ucb3Kredit_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).Checked)
            {
                ucb3Kassenbon.Checked = true;
                ucb3Debit.Checked = false;
                ucb3Schankbediener.Checked = false;
            }
        }

        /// <summary>
        /// The mirror of Kredit: Schankbediener forces Debit on and clears Kassenbon and Kredit.
        /// </summary>
        private void ucb3Schankbediener_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).Checked)
            {
                ucb3Debit.Checked = true;
                ucb3Kassenbon.Checked = false;
                ucb3Kredit.Checked = false;
            }
        }

        /// <summary>
        /// Sets all nine boxes to the state of the all/none box. UmsNeutral only follows while
        /// NurUmsNeutral is off, because NurUmsNeutral keeps it checked and locked.
        /// </summary>
        private void ucb4AlleKeine_CheckedChanged(object sender, EventArgs e)
        {
            ucb4BS.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4PE.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4EV.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4KU.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4AI.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4VW.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4BR.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4SC.Checked = ((UltraCheckEditor)sender).Checked;
            ucb4FA.Checked = ((UltraCheckEditor)sender).Checked;

            // Example: with NurUmsNeutral checked, unchecking all/none clears the nine boxes but
            // leaves UmsNeutral checked.
            if (!ucb4NurUmsNeutral.Checked)
                ucb4UmsNeutral.Checked = ((UltraCheckEditor)sender).Checked;
        }

        /// <summary>
        /// "Only neutral" forces UmsNeutral checked and locks it. Unchecking re-enables UmsNeutral
        /// but leaves it checked.
        /// </summary>
        private void ucb4NurUmsNeutral_CheckedChanged(object sender, EventArgs e)
        {
            if(((UltraCheckEditor)sender).Checked)
            {
                ucb4UmsNeutral.Checked = true;
                ucb4UmsNeutral.Enabled = false;
            }
            else
            {
                ucb4UmsNeutral.Enabled = true;
            }
        }

        /// <summary>
        /// The graphic option is only available for the chronological layout.
        /// </summary>
        private void rb5chron_CheckedChanged(object sender, EventArgs e)
        {
            ucb5GrafBeil.Enabled = ((RadioButton)sender).Checked;
            // Re-runs the report-type handler for the checked button in group 2, because several
            // of its decisions depend on rb5chron, such as the storno reason.
            foreach (Control c in uGroupBoxAuswahl2.Controls)
            {
                if (c is RadioButton && ((RadioButton)c).Checked)
                {
                    rb2_CheckedChanged(c, new EventArgs());
                    break;
                }
            }

            // The handler also runs when chronological loses its check; only gaining the check
            // resets grouping. Grouping is not reset on the first layout selection, while
            // rb5Aktuell is still null.
            if (((RadioButton)sender).Checked)
            {
                if (rb5Aktuell != null)
                    ResetGruppierung();
                rb5Aktuell = (RadioButton)sender;
            }
        }

        /// <summary>
        /// Enables the article dropdown unless storage or invoice positions are selected, since
        /// those types keep it disabled.
        /// </summary>
        private void rb5kompArtikel_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Checked)
            {
                if (!rb2Lager.Checked && !rb2RgPos.Checked)
                    uDropDownBtn5kompArt.Enabled = true;

                // ResetGruppierung only distinguishes chronological from compressed layouts, so
                // grouping is rebuilt only when coming from the chronological layout.
                if (rb5Aktuell == rb5chron)
                    ResetGruppierung();

                rb5Aktuell = (RadioButton)sender;
            }
            else
            {
                uDropDownBtn5kompArt.Enabled = false;
            }
        }

        private void rb5kompWG_CheckedChanged(object sender, EventArgs e)
        {
            // The WG grouping option and dropdown follow this button. The dropdown stays off for
            // invoice positions.
            ucb5kompWGgrupp.Enabled = ((RadioButton)sender).Checked;
            uDropDownBtn5kompWG_NurSummen.Enabled = ((RadioButton)sender).Checked && !rb2RgPos.Checked;
            if (((RadioButton)sender).Checked)
            {
                if (rb5Aktuell == rb5chron)
                    ResetGruppierung();

                rb5Aktuell = (RadioButton)sender;
            }
        }

        /// <summary>
        /// Same rule as the WG layout: the dropdown is enabled only while this layout is checked
        /// and invoice positions is not selected.
        /// </summary>
        private void rb5NurSummen_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Checked && !rb2RgPos.Checked)
                uDropDownBtn5kompWG_NurSummen.Enabled = true;
            else
                uDropDownBtn5kompWG_NurSummen.Enabled = false;
            if (((RadioButton)sender).Checked)
            {
                if (rb5Aktuell == rb5chron)
                    ResetGruppierung();

                rb5Aktuell = (RadioButton)sender;
            }
        }

        /// <summary>
        /// Colors the dropdown red when any option differs from the defaults, which are sorting by
        /// number with none of the five extra boxes checked; otherwise it uses the default color.
        /// </summary>
        private void uDropDownBtn5kompArt_ClosedUp(object sender, EventArgs e)
        {
            if (rbKompArtSortNr.Checked && !ucbKompArtWE.Checked && !ucbKompArtEK.Checked &&
                !ucbKompArtMengentabelle.Checked && !ucbKompArtZugeordneteArtikel.Checked &&
                !ucbKompArtAlleArtikel.Checked)
            {
                uDropDownBtn5kompArt.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            }
            else
            {
                uDropDownBtn5kompArt.Appearance.ForeColor = Color.Red;
            }
        }

        /// <summary>
        /// Red as soon as WE or EK is checked; otherwise the default color.
        /// </summary>
        private void uDropDownBtn5kompWG_NurSummen_ClosedUp(object sender, EventArgs e)
        {
            if (!ucbKompWG_NurSummen_WE.Checked && !ucbKompWG_NurSummen_EK.Checked)
                uDropDownBtn5kompWG_NurSummen.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            else
                uDropDownBtn5kompWG_NurSummen.Appearance.ForeColor = Color.Red;
        }

        /// <summary>
        /// Sets the baseline that each rb2_CheckedChanged branch then narrows. Controls that only
        /// some report types use are disabled here, and shared groups are enabled.
        /// </summary>
        private void ResetControlsEnabled()
        {
            foreach (var c in uGroupBoxAuswahl1.Controls)
            {
                // xtbStunden is skipped, so its enabled state is left unchanged by this reset.
                if (((Control)c) == xtbStunden)
                    continue;
                ((Control)c).Enabled = true;
            }

            // Restores the labels that the invoice, chip and storage branches rename.
            ulblBonRgNr.Text = "Bon-Nummer";
            ulblLagerVon.Text = "Lagerfassung von";
            ulblLagerAuf.Text = "auf";

            ucb2Rg_Positionen.Enabled = false;
            ucb2Rg_Namen.Enabled = false;
            uDropDownBtnRgArten.Enabled = false;
            ucb2PLZ_gruppSummen.Enabled = false;
            // The PLZ sum option is also unchecked, because btnGruppierung_Click only re-enables
            // it for the invoice report with PLZ grouping.
            ucb2PLZ_gruppSummen.Checked = false;
            ucb2Stornogrund.Enabled = false;

            uDropDownBtnLager.Enabled = false;
            uDropDownBtnZA.Enabled = false;
            uDropDownBtnChip.Enabled = false;
            btnBMF_Explorer.Enabled = false;

            uGroupBoxAuswahl3.Enabled = true;
            uGroupBoxAuswahl4.Enabled = true;
            // Group 4 boxes are re-enabled one by one, since branches disable them individually
            // while the group itself stays enabled.
            foreach (var c in uGroupBoxAuswahl4.Controls)
            {
                ((Control)c).Enabled = true;
            }

            uGroupBoxAuswahl5.Enabled = true;
            rb5chron.Enabled = true;
            rb5kompArtikel.Enabled = true;
            rb5kompWG.Enabled = true;
            rb5NurSummen.Enabled = true;
        }

        private void btnGruppierung_Click(object sender, EventArgs e)
        {
            // After the grouping dialog is shown, the button color and tooltip are refreshed from
            // the new criteria.
            frmGroup.form_show();
            GruppierungButtonColorTooltip();

            // The PLZ sum option is only offered for the invoice report when PLZ is among the
            // grouping criteria; otherwise it is disabled and unchecked.
            if (rb2Rg.Checked)
            {
                if (frmGroup.GroupCriteria.Contains(formZENLAVIOgroup.GroupItems.PLZ))
                {
                    ucb2PLZ_gruppSummen.Enabled = true;
                }
                else
                {
                    ucb2PLZ_gruppSummen.Enabled = false;
                    ucb2PLZ_gruppSummen.Checked = false;
                }
            }
        }

        /// <summary>
        /// Derives a grouping mode from the checked report type and layout and makes frmGroup reset
        /// its items for that mode.
        /// </summary>
        private void ResetGruppierung()
        {
            formZENLAVIOgroup.Modus mode;

            // With the quantity table option active, no grouping applies, which also disables the
            // grouping button below.
            if (uDropDownBtn5kompArt.Enabled && ucbKompArtMengentabelle.Checked)
                mode = formZENLAVIOgroup.Modus.KeineGruppierung;
            else
                mode = (rb2AlleBons.Checked || rb2Minusbons.Checked || rb2Stornos.Checked || rb2Preisaenderungen.Checked) ?
                        (rb5chron.Checked ? formZENLAVIOgroup.Modus.AlleBonsChronologisch : formZENLAVIOgroup.Modus.AlleBonsArtikelsortiert) :
                        (rb2Zimmer.Checked ? (rb5chron.Checked ? formZENLAVIOgroup.Modus.ZimmerChronologisch : formZENLAVIOgroup.Modus.ZimmerKomprimiert) :
                        (rb2Sammeltisch.Checked ? (rb5chron.Checked ? formZENLAVIOgroup.Modus.SammeltischeChronologisch : formZENLAVIOgroup.Modus.SammeltischeKomprimiert) :
                        (rb2Rg.Checked ? formZENLAVIOgroup.Modus.Rechnungen :
                        (rb2RgPos.Checked ? formZENLAVIOgroup.Modus.Rechnungspositionen :
                        (rb2Chipgruppen.Checked ? formZENLAVIOgroup.Modus.Chipgruppen : 
                        (rb2Gaeste.Checked ? formZENLAVIOgroup.Modus.Gaeste : formZENLAVIOgroup.Modus.Lager))))));

            // Two flags are passed along: assigned articles, counted only while the article
            // dropdown is enabled, and article output for chip groups.
            frmGroup.ResetItems(mode, uDropDownBtn5kompArt.Enabled && ucbKompArtZugeordneteArtikel.Checked, rb2Chipgruppen.Checked && ucbChipAusgabeArtikel.Checked);

            btnGruppierung.Enabled = mode != formZENLAVIOgroup.Modus.KeineGruppierung;
            GruppierungButtonColorTooltip();
        }

        /// <summary>
        /// The grouping button turns red and lists the criteria in order whenever any grouping is
        /// set.
        /// </summary>
        private void GruppierungButtonColorTooltip()
        {
            // Button-Farbe und Tooltip anpassen
            if (frmGroup.GroupCriteria.Count == 0)
            {
                btnGruppierung.ForeColor = this.ForeColor;
                tooltipGroupOrder.SetToolTip(btnGruppierung, "keine Gruppierung");
            }
            else
            {
                btnGruppierung.ForeColor = Color.Red;

                // Example: criteria PLZ and one other item give "Gruppierung: PLZ, " plus that
                // item's name. The last two characters are removed to drop the trailing ", ",
                // which always exists because the list holds at least one item.
                string str = "Gruppierung: ";
                foreach (formZENLAVIOgroup.GroupItems it in frmGroup.GroupCriteria)
                {
                    str += it.ToString() + ", ";
                }
                str = str.Remove(str.Length - 2);
                tooltipGroupOrder.SetToolTip(btnGruppierung, str);
            }
        }
    }
}
