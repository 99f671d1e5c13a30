/*
 * Event handlers and helpers for a details form that edits one record of the kabdsql table, keyed
 * by the short code field "bdsqlkurz". Checkbox and option handlers keep related settings
 * consistent: a master box drives eight account boxes, several pairs imply or exclude each other,
 * and some choices enable input fields. Back and forward navigation, through the buttons or PageUp
 * and PageDown, reads the record buffer formKABDSQL.help.BtrvRec with GetEqual and then
 * GetPrevious or GetNext. It then moves the kalock lock from the code held in sKurzbez to the new
 * code before Felder_fuellen loads the fields. For a new entry (bNeuanlage), leaving the short
 * code field checks the table for a duplicate, and closing the form releases the lock, clears the
 * fields and lists, and restores the window state.
 */
using System;
using System.Windows.Forms;

using BtLib;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;

using kahelp;
using Pervasive.Data.SqlClient;

using XTextBox;

using System.Data.OleDb;


namespace KABDSQL
{
    public partial class formKABDSQLdetails : System.Windows.Forms.Form
    {

        /// <summary>
        /// Shared handler for the account boxes: after any one of them changes, the state of the
        /// master box is worked out again.
        /// </summary>
        private void ucbKonto_CheckedChanged(object sender, EventArgs e)
        {
            ucbKontoAlleKeinesCheckState();
        }
       
        /// <summary>
        /// Only the two uniform cases touch the master box. Setting it in a mixed state would make
        /// ucbKontoAlleKeines_CheckedChanged write its value into all eight boxes, so unchecking
        /// one of eight would clear the other seven. A mixed state therefore leaves the master as
        /// it was.
        /// </summary>
        private void ucbKontoAlleKeinesCheckState()
        {
            if (ucbKontoBS.Checked &&
               ucbKontoPE.Checked &&
               ucbKontoEV.Checked &&
               ucbKontoKU.Checked &&
               ucbKontoAI.Checked &&
               ucbKontoBR.Checked &&
               ucbKontoSC.Checked && 
               ucbKontoVW.Checked) 
            { 
                ucbKontoAlleKeines.Checked = true; 
            }
           

            if (!ucbKontoBS.Checked &&
             !ucbKontoPE.Checked &&
             !ucbKontoEV.Checked &&
             !ucbKontoKU.Checked &&
             !ucbKontoAI.Checked &&
             !ucbKontoBR.Checked &&
             !ucbKontoSC.Checked &&
             !ucbKontoVW.Checked)
            {
                ucbKontoAlleKeines.Checked = false;
            }
           
        }

        /// <summary>
        /// Joins the short code and the name with one space, so "K1" and "Bar" give "K1 Bar".
        /// </summary>
        private void lblBediener_Text()
        {
            this.lblBediener.Text = this.xtbKurzbez.Text + " " + this.tbName.Text;
        }

        /// <summary>
        /// Only three levels are searched: tab controls placed directly on the form, their tab
        /// pages, and at most one group box on a page. An XTextBox nested deeper, or placed outside
        /// a tab control, is not formatted.
        /// </summary>
        private void XTextBox_alle_formatieren()
        {
            foreach (System.Windows.Forms.Control ControlForm in this.Controls)
            {
                if (ControlForm is Infragistics.Win.UltraWinTabControl.UltraTabControl)
                {
                    foreach (System.Windows.Forms.Control ControlTabPage in ControlForm.Controls)
                    {
                        if (ControlTabPage is Infragistics.Win.UltraWinTabControl.UltraTabPageControl)
                        {
                            foreach (System.Windows.Forms.Control ContOnPage in ControlTabPage.Controls)
                            {
                                if (ContOnPage is Infragistics.Win.Misc.UltraGroupBox)
                                {
                                    foreach (System.Windows.Forms.Control ContInGrp in ContOnPage.Controls)
                                    {
                                        if (ContInGrp is XTextBox.XTextBox)
                                        {
                                            ((XTextBox.XTextBox)ContInGrp).FormateXTextBox();
                                        }
                                    }
                                }
                                else
                                {
                                    if (ContOnPage is XTextBox.XTextBox)
                                    {
                                        ((XTextBox.XTextBox)ContOnPage).FormateXTextBox();
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Does nothing unless a new entry is being made and the short code field is not empty. The
        /// code goes into the key field of the shared buffer and is read with GetEqual. A return of
        /// 0 means a record with that code already exists, so the user is warned, the field is
        /// cleared and gets focus again. Any other return value counts as a free code.
        /// </summary>
        private void KurzBez_pruefen()
        {
            string neueKurz = null;

            if (this.bNeuanlage != true) return;
            if (this.xtbKurzbez.Text == string.Empty) return;
            neueKurz = this.xtbKurzbez.Text;
            try
            {
                // Sets the key in the same buffer the navigation handlers use, so this read also
                // changes that buffer's position and contents.
                formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql]["bdsqlkurz"] = neueKurz;
                int iReclen = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql].Read(Operation.GetEqual);
                if (iReclen == 0)
                {
                    formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.tabKABDSQL, "Kurzbezeichnung " + neueKurz + " ist bereits vergeben!", MessageBoxButtons.OK);
                    this.xtbKurzbez.Text = string.Empty;
                    this.xtbKurzbez.Focus();
                }
            }
            catch (BtLib.Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.tabKABDSQL, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception Ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.tabKABDSQL, Ex, MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Steps to the previous record in short-code order. The new record's lock is taken before
        /// the old one is released, and only then are the fields reloaded and the button states
        /// worked out again.
        /// </summary>
        private void ubtnZurueck_Click(object sender, EventArgs e)
        {
            // A record reached by moving back always has one after it, so the forward button can
            // be enabled before the read.
            if (this.ubtnVor.Enabled == false) this.ubtnVor.Enabled = true;

            string locSatz = string.Empty;
            try
            {
                // Positions from the code shown in the field, not from sKurzbez; GetPrevious then
                // steps from the position that this GetEqual read leaves.
                formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql]["bdsqlkurz"] = this.xtbKurzbez.Text;

                retval = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql].Read(Operation.GetEqual);
                // Positions on the current short code first, then steps one record back in key
                // order; when no record lies before it, or a read throws, the form stays on the
                // current record and keeps its lock.
                retval = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql].Read(Operation.GetPrevious);
                if (retval != 0) return;

                locSatz = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql]["bdsqlkurz"].ToString();
            }
            catch (BtLib.Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.tabKABDSQL, ex, MessageBoxButtons.OK);
                return;
            }
            catch (System.Exception Ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.tabKABDSQL, Ex, MessageBoxButtons.OK);
                return;
            }

            // If Try_insert_lock returns false, the form stays on the current record and keeps its
            // current lock. The old lock is released only after the new one is held, so a failed
            // move does not leave the form without a lock.
            if (formKABDSQL.help.kalock.Try_insert_lock(locSatz, kalock.clsKalock.enumTabellen.bdsqlkurz, true) == false) return;
            formKABDSQL.help.kalock.Delete_lock(this.sKurzbez, kalock.clsKalock.enumTabellen.bdsqlkurz);
            // From here sKurzbez names the locked record; the next move and FormClosing release
            // the lock by this value.
            this.sKurzbez = locSatz;

            // Daten-Felder füllen
            this.Felder_fuellen(this.sKurzbez);

            this.Refresh();
            // Schaltflächen entsprechend aktivieren u deaktivieren
            this.Button_Vor_Zurueck_enabled();
        }

        /// <summary>
        /// Same steps as ubtnZurueck_Click, but reads with GetNext. A non-zero return, for example
        /// at the last record, leaves the form, its fields and its lock unchanged.
        /// </summary>
        private void ubtnVor_Click(object sender, EventArgs e)
        {
            // A record reached by moving forward always has one before it, so the back button can
            // be enabled first.
            if (this.ubtnZurueck.Enabled == false) this.ubtnZurueck.Enabled = true;

            string locSatz = string.Empty;
            try
            {
                formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql]["bdsqlkurz"] = this.xtbKurzbez.Text;

                retval = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql].Read(Operation.GetEqual);
                retval = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql].Read(Operation.GetNext);
                if (retval != 0) return;

                locSatz = formKABDSQL.help.BtrvRec[clsKahelp.Table.kabdsql]["bdsqlkurz"].ToString();
            }
            catch (BtLib.Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.tabKABDSQL, ex, MessageBoxButtons.OK);
                return;
            }
            catch (System.Exception Ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.tabKABDSQL, Ex, MessageBoxButtons.OK);
                return;
            }

            // The new lock comes first for the same reason as in ubtnZurueck_Click: a refused lock
            // returns before the current lock is touched.
            if (formKABDSQL.help.kalock.Try_insert_lock(locSatz, kalock.clsKalock.enumTabellen.bdsqlkurz, true) == false) return;
            formKABDSQL.help.kalock.Delete_lock(this.sKurzbez, kalock.clsKalock.enumTabellen.bdsqlkurz);
            this.sKurzbez = locSatz;

            // Daten-Felder füllen
            this.Felder_fuellen(this.sKurzbez);

            this.Refresh();
            // Schaltflächen entsprechend aktivieren u deaktivieren
            this.Button_Vor_Zurueck_enabled();
        }

        /// <summary>
        /// PageUp and PageDown move back and forward only when the matching button is enabled and
        /// no new entry is in progress. Enter formats the active text box and then saves.
        /// </summary>
        private void formKABDSQLdetails_KeyDown(object sender, KeyEventArgs e)
        {
            // Blättern ...
            if (e.KeyValue == (int)Keys.PageUp)
            {
                // The page key is marked handled even when no move follows, for example during a
                // new entry.
                e.Handled = true;
                if (this.ubtnZurueck.Enabled == true && this.bNeuanlage != true)
                {
                    if (this.ultraTabControl1.Focused || this.uceSchank.Focused || this.uComboEditorLager.Focused)
                    {
                        this.tbName.Focus();
                    }
                    // The click handler does not use its sender or arguments, so placeholder
                    // objects are passed.
                    this.ubtnZurueck_Click(new Object(), new EventArgs());
                }

            }
            if (e.KeyValue == (int)Keys.PageDown)
            {
                e.Handled = true;
                if (this.ubtnVor.Enabled == true && this.bNeuanlage != true)
                {
                    if (this.ultraTabControl1.Focused || this.uceSchank.Focused || this.uComboEditorLager.Focused)
                    {
                        this.tbName.Focus();
                    }
                    this.ubtnVor_Click(new Object(), new EventArgs());
                }
            }
            // Enter is not marked handled, so the key still reaches the form's controls as well as
            // starting the save.
            if (e.KeyValue == (int)Keys.Enter)
            {
                // Formats the box that has focus before uBtnSpeichern_Click runs, so its content
                // goes through FormateXTextBox before the save.
                if (this.ActiveControl is XTextBox.XTextBox)
                {
                    ((XTextBox.XTextBox)this.ActiveControl).FormateXTextBox();
                }

                this.uBtnSpeichern_Click(new Object(), new EventArgs());
            }
        }

        /// <summary>
        /// When checked, the list is enabled and shows its first entry. When unchecked, the
        /// selection is cleared with index -1 and the list is disabled.
        /// </summary>
        private void ucbSchank_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).CheckState == CheckState.Checked)
            {
                this.uceSchank.Enabled = true;
                this.uceSchank.SelectedIndex = 0;
            }
            else
            {
                this.uceSchank.Enabled = false;
                this.uceSchank.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Together with ucbRgStornieren_CheckedChanged, this keeps the rule that cancelling
        /// requires changing. Each handler only writes the other box in the direction that keeps
        /// the rule, so the two cannot switch each other back and forth.
        /// </summary>
        private void ucbRgAendernAktuell_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ucbRgAendernAktuell.Checked == false) this.ucbRgStornieren.Checked = false;
        }

        /// <summary>
        /// Checking cancel also checks change; unchecking cancel leaves change as it is.
        /// </summary>
        private void ucbRgStornieren_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ucbRgStornieren.Checked == true) this.ucbRgAendernAktuell.Checked = true;
        }

        /// <summary>
        /// Same rule for table rebooking and its receipt option: the receipt option cannot stay
        /// checked without rebooking.
        /// </summary>
        private void ucbTischUmbuchen_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).CheckState == CheckState.Unchecked)
            {
                ucbTischUmbuchenBon.CheckState = CheckState.Unchecked;
            }
        }

        /// <summary>
        /// Checking the receipt option turns rebooking on.
        /// </summary>
        private void ucbMitBon_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).CheckState == CheckState.Checked)
            {
                ucbTischUmbuchen.CheckState = CheckState.Checked;
            }
        }

        /// <summary>
        /// Each of the eight writes can raise ucbKonto_CheckedChanged. Once all eight agree, that
        /// handler sets the master to the value it already has, so the boxes end in a uniform
        /// state.
        /// </summary>
        private void ucbKontoAlleKeines_CheckedChanged(object sender, EventArgs e)
        {
            if (ucbKontoAlleKeines.Checked == true)
            {
                ucbKontoBS.Checked = true;
                ucbKontoPE.Checked = true;
                ucbKontoEV.Checked = true;
                ucbKontoKU.Checked = true;
                ucbKontoAI.Checked = true;
                ucbKontoBR.Checked = true;
                ucbKontoSC.Checked = true;
                ucbKontoVW.Checked = true;
            }
            else
            {
                ucbKontoBS.Checked = false;
                ucbKontoPE.Checked = false;
                ucbKontoEV.Checked = false;
                ucbKontoKU.Checked = false;
                ucbKontoAI.Checked = false;
                ucbKontoBR.Checked = false;
                ucbKontoSC.Checked = false;
                ucbKontoVW.Checked = false;
            }
        }

        /// <summary>
        /// Clearing stock rebooking also clears its default option, which disables the from and to
        /// fields through the next handler.
        /// </summary>
        private void ucbLagerUmbuchen_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).CheckState == CheckState.Unchecked)
            {
                ucbLagerUmbuchenVorgabe.CheckState = CheckState.Unchecked;
            }
        }

        /// <summary>
        /// The default option requires stock rebooking and controls whether the from and to fields
        /// can be edited. Focus goes to the from field only when the option is checked.
        /// </summary>
        private void ucbLagerUmbuchenVorgabe_CheckedChanged(object sender, EventArgs e)
        {
            if (((UltraCheckEditor)sender).CheckState == CheckState.Checked)
            {
                ucbLagerUmbuchen.CheckState = CheckState.Checked;
                xtbLagerUmbuchenVon.Enabled = true;
                xtbLagerUmbuchenNach.Enabled = true;

                xtbLagerUmbuchenVon.Focus();
            }
            else
            {
                xtbLagerUmbuchenVon.Enabled = false;
                xtbLagerUmbuchenNach.Enabled = false;
            }
        }

        /// <summary>
        /// Checking one of the two start options clears the other; both may be unchecked at the
        /// same time.
        /// </summary>
        private void ucbMitZiStarten_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ucbMitZiStarten.Checked == true) this.ucbMitBelTiStarten.Checked = false;
        }

        private void ucbMitBelTiStarten_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ucbMitBelTiStarten.Checked == true) this.ucbMitZiStarten.Checked = false;
        }

        /// <summary>
        /// Index 0 or 1 disables the four discount fields; any other index, for example 2, enables
        /// them and focuses the first. Felder_leeren selects index 0, so a new entry starts with
        /// the fields disabled.
        /// </summary>
        private void uOptionSetRabatte_ValueChanged(object sender, EventArgs e)
        {
            if (((UltraOptionSet)sender).CheckedIndex == 0 || ((UltraOptionSet)sender).CheckedIndex == 1)
            {
                xtbRabatt1.Enabled = false;
                xtbRabatt2.Enabled = false;
                xtbRabatt3.Enabled = false;
                xtbRabatt4.Enabled = false;
            }
            else
            {
                xtbRabatt1.Enabled = true;
                xtbRabatt2.Enabled = true;
                xtbRabatt3.Enabled = true;
                xtbRabatt4.Enabled = true;

                xtbRabatt1.Focus();
            }
        }

        private void ubtnNeu_Click(object sender, EventArgs e)
        {
            this.SetToStatusNeu(false);
        }

        /// <summary>
        /// Leert die Felder für eine Neuanlage: Text- und Kontrollkästchen auf den Registerseiten,
        /// direkt oder in einer Gruppe, die Auswahllisten auf ihren ersten Eintrag, die Optionen auf
        /// die Vorgaben der Neuanlage (wie form_show) und die Werte des zuletzt geladenen Bedieners.
        /// </summary>
        private void Felder_leeren()
        {
            foreach (System.Windows.Forms.Control ControlTabPage in this.ultraTabControl1.Controls)
            {
                foreach (System.Windows.Forms.Control ContOnPage in ControlTabPage.Controls)
                {
                    if (ContOnPage is Infragistics.Win.Misc.UltraGroupBox)
                    {
                        foreach (System.Windows.Forms.Control ContInGrp in ContOnPage.Controls)
                        {
                            // Clears only controls that pass the TextBox check; any other kind of
                            // control on a page keeps its value.
                            if (ContInGrp is TextBox) ((TextBox)ContInGrp).Text = string.Empty;
                            if (ContInGrp is UltraCheckEditor) ((UltraCheckEditor)ContInGrp).Checked = false;
                        }
                    }
                    else
                    {
                        if (ContOnPage is TextBox) ((TextBox)ContOnPage).Text = string.Empty;
                        if (ContOnPage is UltraCheckEditor) ((UltraCheckEditor)ContOnPage).Checked = false;
                    }
                }
            }

            uComboEditorLager.SelectedIndex = 0;
            uceKarte.SelectedIndex = 0;
            uceRaeume.SelectedIndex = 0;
            uOptionSetBedienerFuer.CheckedIndex = 0;
            // Unlike the other two option sets, the negative-quantity option starts on its second
            // entry.
            uOptionSetMinusmenge.CheckedIndex = 1;
            uOptionSetRabatte.CheckedIndex = 0;

            // Also clears the values taken from the last loaded record, so nothing from it carries
            // over into a new entry.
            sCommis = string.Empty;
            sBedienerFuer = string.Empty;
            this.lblBediener.Text = string.Empty;
        }

        /// <summary>
        /// The duplicate check runs each time focus leaves the short code field; KurzBez_pruefen
        /// itself skips it outside a new entry.
        /// </summary>
        private void xtbKurzbez_Leave(object sender, EventArgs e)
        {
            KurzBez_pruefen();
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void formKABDSQLdetails_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Sperre wieder freigeben (eine Neuanlage ohne Speichern hält keine)
            if (sKurzbez != string.Empty) formKABDSQL.help.kalock.Delete_lock(sKurzbez, kalock.clsKalock.enumTabellen.kassenbedsql);

            // Felder leeren; die Auswahllisten legt Auswahllisten_fuellen beim nächsten Öffnen neu an
            Felder_leeren();
            // The lists are emptied only after Felder_leeren, which still sets their selected
            // index to 0.
            uceKarte.Items.Clear();
            uComboEditorLager.Items.Clear();
            uceRaeume.Items.Clear();

            // Fenstergroesse wiederherstellen, Bedienerliste wieder zeigen
            formKABDSQL.help.SetWindowStateLocationSize(false, _form, this);
        }

    }
}
