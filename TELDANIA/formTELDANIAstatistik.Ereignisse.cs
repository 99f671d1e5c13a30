/*
 * Event handlers for a statistics form. On closing, the handlers clear the datasets, tables, grid
 * filters and combo lists, then save the window state. Text boxes and date editors share the
 * bAlreadyFocused flag so their whole content is selected once, whether focus arrives by keyboard
 * or by the first mouse click. Leaving either date editor fills an empty date with dtKassendatum
 * and keeps the start date on or before the end date.
 */
using System;
using System.Windows.Forms;

namespace TELDANIA {
    public partial class formTELDANIAstatistik : Form {
        #region Function Ausgabe_Status_Reset
        /// <summary>
        /// Resets the status output: empties the label and closes the second splash screen.
        /// </summary>
        private void Ausgabe_Status_Reset() {
            lblAusgabe.Text = String.Empty;
            CloseSplashScreen2();
        }
        #endregion
        #region Function Check_string_field_is_incorrect
        /// <summary>
        /// Returns true, after showing the message, when a separator list is malformed: a comma or
        /// hyphen at either end, or two separators side by side. For example, "1,3-5" passes, while
        /// "5-" and "1,,2" are rejected.
        /// </summary>
        private Boolean Check_string_field_is_incorrect(string Text) {
            if ((Text.StartsWith(",") || Text.EndsWith(",") || Text.StartsWith("-") || Text.EndsWith("-") || Text.Contains(",,") || Text.Contains("--") || Text.Contains("-,") || Text.Contains(",-"))) { formTELDANIA.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Messages_New, sMessageFormat, MessageBoxButtons.OK); return true; } else return false;
        }
        #endregion
        #region Events

        #region TELDANIA
        private void formTELDANIAstatistik_FormClosing(object sender, FormClosingEventArgs e) {
            // The empty catch lets the window state below be saved even if one of the clearing
            // steps throws.
            try {
                _ds.Clear();
                tblLief.Clear();
                ultraGridLief.DisplayLayout.Bands[0].ColumnFilters.ClearAllFilters();
                tblArtikel.Clear();
                ultraGridArtikel.DisplayLayout.Bands[0].ColumnFilters.ClearAllFilters();
                _dsKarten.Clear();
                uceWG.Items.Clear();
                uceLagerVon.Items.Clear();
                uceLagerAuf.Items.Clear();
                uceBetriebVon.Items.Clear();
                uceBetriebAuf.Items.Clear();
            } catch {
            }
            formTELDANIA.help.SetWindowStateLocationSize(false, _formKawe, this);
        }
        #endregion

        #region Schliesssen
        private void btnSchliessen_Click(object sender, EventArgs e) { Close(); }
        #endregion

        #region Textboxen Artikelnummer, Bestellnummer, Chargennummer etc.
        private void textBox_Enter(object sender, EventArgs e) {
            // Acts only on keyboard entry; focus gained by mouse is handled in textBox_MouseUp
            // instead.
            if ((Control.MouseButtons == MouseButtons.None)) {
                if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor) (sender as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).SelectAll(); else (sender as TextBox).SelectAll();
                bAlreadyFocused = true;
            }
        }
        private void textBox_Leave(object sender, EventArgs e) {
            #region Datum
            if (sender == udtDatumVon) {
                // Fills an empty start date with dtKassendatum, then moves the end date up to it
                // if the end date is empty or earlier. For example, a start of the 10th with an
                // end of the 5th sets the end to the 10th.
                if (udtDatumVon.Value == null) udtDatumVon.DateTime = dtKassendatum;
                if (udtDatumBis.Value == null || udtDatumBis.DateTime < udtDatumVon.DateTime) udtDatumBis.DateTime = udtDatumVon.DateTime;
            }
            if (sender == udtDatumBis) {
                // Mirrors the start-date case: the start date is pulled down to the end date when
                // it is empty or later.
                if (udtDatumBis.Value == null) udtDatumBis.DateTime = dtKassendatum;
                if (udtDatumVon.Value == null || udtDatumVon.DateTime > udtDatumBis.DateTime) udtDatumVon.DateTime = udtDatumBis.DateTime;
            }
            #endregion
            // Clearing the flag lets the next mouse entry select all again.
            bAlreadyFocused = false;
        }
        private void textBox_MouseUp(object sender, MouseEventArgs e) {
            if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor) {
                // Selects all only on the first click after entry, and only if no text was
                // dragged, so later clicks just place the caret.
                if (!bAlreadyFocused && (sender as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).SelectionLength == 0) {
                    (sender as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).SelectAll();
                    bAlreadyFocused = true;
                }
            } else {
                if ((!bAlreadyFocused) && ((sender as TextBox).SelectionLength == 0)) {
                    (sender as TextBox).SelectAll();
                    bAlreadyFocused = true;
                }
            }
        }
        private void textBox_KeyUp(object sender, KeyEventArgs e) {
            // After PageUp or PageDown, the whole content is selected again.
            if (e.KeyValue == (int)Keys.PageUp || e.KeyValue == (int)Keys.PageDown) {
                if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor) (sender as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).SelectAll(); else (sender as TextBox).SelectAll();
            }
        }
        #endregion

        #endregion

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
