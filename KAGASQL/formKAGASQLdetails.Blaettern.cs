/*
 * Provides record navigation and small handlers for the KAGASQL details form. The back and forward
 * buttons, and PageUp and PageDown, step through the KAGASQL table using the shared Btrieve record
 * in formKAGASQL.help. On each step the lock moves from the shown short code to the new one, then
 * Felder_fuellen refills the fields. The field sKurzbez holds the shown short code, and
 * Button_Vor_Zurueck_enabled compares it with the table's first and last records to set the
 * buttons. ChipNrBereitsVergeben uses SQL to check whether a chip number already belongs to
 * another record.
 */
using System;
using System.Collections;
using System.Text;
using System.Windows.Forms;

using Pervasive.Data.SqlClient;
using BtLib;
using kahelp;
using kalog;
using kalock;
using KACDSQL;

namespace KAGASQL
{
    public partial class formKAGASQLdetails : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns true only if a different record already has this chip number with a non-null
        /// short code, and shows a message naming it. Numbers of zero or below count as free
        /// without a query. Any exception is shown and gives false, so a failed query counts as not
        /// assigned.
        /// </summary>
        private bool ChipNrBereitsVergeben(long ChipNr)
        {
            if (ChipNr <= 0) return false;

            try
            {
                // The short code in xtbKurzbez fills the ? parameter so the record's own chip is
                // excluded; for example, ChipNr 4711 on record "MUE" is reported only if a row
                // other than "MUE" holds it.
                sSQL = "SELECT RTRIM(gasqlkurz), RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkartennr = '" + ChipNr +
                       "' AND gasqlkurz <> ?";
                // The command object is a shared field, so parameters left from an earlier query
                // would otherwise bind to the placeholder.
                cmd.Parameters.Clear();
                cmd.Parameters.Add(new PsqlParameter("gasqlkurz", this.xtbKurzbez.Text));
                cmd.CommandText = sSQL;
                this._dr = cmd.ExecuteReader();
                // Only the first matching row is read and reported.
                if (this._dr.Read() && this._dr.GetValue(0) != System.DBNull.Value)
                {
                    formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.KAGASQL, "ChipNr wurde bereits an '" +
                    this._dr.GetString(0) + " (" + this._dr.GetString(1) + ")' vergeben", MessageBoxButtons.OK);
                    // The reader is closed on both paths so _dr is not left open for the next
                    // command on cmd.
                    this._dr.Close();
                    return true;
                }
                this._dr.Close();
                return false;
            }
            catch (PsqlException ex)
            {
                formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Shows the form again and restores it to normal size unless the passed form is maximized,
        /// then repaints.
        /// </summary>
        private void Resize_Nach_ShowDialog(System.Windows.Forms.Form _form)
        {
            if (!this.Visible) this.Visible = true;

            if (_form.WindowState == System.Windows.Forms.FormWindowState.Maximized)
            {
            }
            else
            {
                WindowState = System.Windows.Forms.FormWindowState.Normal;
            }

            this.Refresh();
        }

        /// <summary>
        /// Reads the first and last records by key, then disables back when the shown code is the
        /// first and forward when it is the last. These reads move the shared record position,
        /// which is why the click handlers position again by GetEqual before stepping.
        /// </summary>
        private void Button_Vor_Zurueck_enabled()
        {
            // prüfen, ob Vor- bzw. Zurückbutton angezeigt werden soll
            try
            {
                formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL].Read(Operation.GetFirst); // zurueck
                // With codes A, B and C and sKurzbez "A", back is disabled; forward stays enabled
                // because the last record is "C".
                if (sKurzbez == ((Hashtable)formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL])["gasqlkurz"].ToString())
                    this.ubtnZurueck.Enabled = false;
                else
                    this.ubtnZurueck.Enabled = true;

                formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL].Read(Operation.GetLast); // vor
                if (sKurzbez == ((Hashtable)formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL])["gasqlkurz"].ToString())
                    this.ubtnVor.Enabled = false;
                else
                    this.ubtnVor.Enabled = true;
            }
            catch (BtLib.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
            }
        }

        private void ubtnZurueck_Click(object sender, EventArgs e)
        {
            // After stepping back, the record just left lies ahead, so forward can be enabled
            // without a check.
            if (!this.ubtnVor.Enabled)
                this.ubtnVor.Enabled = true;

            string sNeuKurz = string.Empty;
            try
            {
                ((Hashtable)formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL])["gasqlkurz"] = this.xtbKurzbez.Text;
                // GetEqual puts the position back on the shown record, because
                // Button_Vor_Zurueck_enabled left it on the last record; GetPrevious then moves
                // one record back in key order.
                retval = formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL].Read(Operation.GetEqual);
                retval = formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL].Read(Operation.GetPrevious); // zurueck
                // If a read throws, the error is shown and the form stays on the current
                // record.
                sNeuKurz = ((Hashtable)formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL])["gasqlkurz"].ToString();
            }
            catch (BtLib.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
                return;
            }
            catch (System.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
                return;
            }

            // Lock setzen
            if (!formKAGASQL.help.kalock.Try_insert_lock(sNeuKurz, clsKalock.enumTabellen.KAGASQL, true))
                return;
            // lockeintrag löschen
            formKAGASQL.help.kalock.Delete_lock(sKurzbez, clsKalock.enumTabellen.KAGASQL);

            // This line is reached only if the new record was locked; a failed lock returns
            // earlier and leaves sKurzbez, the fields and the old lock as they were.
            sKurzbez = sNeuKurz;
            Felder_fuellen(sKurzbez);
            this.Refresh();

            // Sets the buttons for the new position, which again leaves the shared record on the
            // last record.
            Button_Vor_Zurueck_enabled();
        }

        /// <summary>
        /// Works like ubtnZurueck_Click but steps forward with GetNext and re-enables back.
        /// </summary>
        private void ubtnVor_Click(object sender, EventArgs e)
        {
            if (!this.ubtnZurueck.Enabled)
                this.ubtnZurueck.Enabled = true;

            string sNeuKurz = string.Empty;
            try
            {
                ((Hashtable)formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL])["gasqlkurz"] = this.xtbKurzbez.Text;
                // Puts the position back on the shown record before GetNext, for the same reason
                // as in the back handler.
                retval = formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL].Read(Operation.GetEqual);
                retval = formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL].Read(Operation.GetNext); // vor
                sNeuKurz = ((Hashtable)formKAGASQL.help.BtrvRec[clsKahelp.Table.KAGASQL])["gasqlkurz"].ToString();
            }
            catch (BtLib.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
                return;
            }
            catch (System.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.KAGASQL, ex, MessageBoxButtons.OK);
                return;
            }

            // Lock setzen
            if (!formKAGASQL.help.kalock.Try_insert_lock(sNeuKurz, clsKalock.enumTabellen.KAGASQL, true))
                return;
            // lockeintrag löschen
            formKAGASQL.help.kalock.Delete_lock(sKurzbez, clsKalock.enumTabellen.KAGASQL);

            sKurzbez = sNeuKurz;
            Felder_fuellen(sKurzbez);
            this.Refresh();

            Button_Vor_Zurueck_enabled();

        }

        private void formKAGASQLdetails_KeyDown(object sender, KeyEventArgs e)
        {
            // PageUp is ignored while ultraTextEditor1 has focus; otherwise the key is marked
            // handled even when no step takes place.
            if (e.KeyValue == (int)Keys.PageUp && !this.ultraTextEditor1.Focused)
            {
                e.Handled = true;

                // Records are not changed while a new record is being entered (bNeuanlage).
                if (this.ubtnZurueck.Enabled && !bNeuanlage)
                {
                    if (this.uComboEditorAnrede.Focused ||
                        (this.uComboEditorTitel.Focused || this.uComboEditorStaat.Focused))
                        this.tbNachname.Focus();

                    this.ubtnZurueck_Click(new object(), new EventArgs());
                }
            }
            if (e.KeyValue == (int)Keys.PageDown && !this.ultraTextEditor1.Focused)
            {
                e.Handled = true;

                if (this.ubtnVor.Enabled && !bNeuanlage)
                {
                    if (this.uComboEditorAnrede.Focused ||
                        (this.uComboEditorTitel.Focused || this.uComboEditorStaat.Focused))
                        this.tbNachname.Focus();

                    this.ubtnVor_Click(new object(), new EventArgs());
                }
            }
            // Return saves the record unless tbBemerkung or ultraTextEditor1 has focus; an active
            // XTextBox is formatted first so its text is formatted before saving.
            if (e.KeyValue == (int)Keys.Return && !(this.tbBemerkung.Focused || this.ultraTextEditor1.Focused))
            {
                if (this.ActiveControl is XTextBox.XTextBox)
                {
                    ((XTextBox.XTextBox)this.ActiveControl).FormateXTextBox();
                }
                this.uBtnSpeichern_Click(new object(), new EventArgs());
            }
        }

        /// <summary>
        /// Selecting the second tab puts the cursor in ultraTextEditor1.
        /// </summary>
        private void ultraTabControl1_SelectedTabChanged(object sender, Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs e)
        {
            if (e.Tab == ultraTabPageControl2.Tab) this.ultraTextEditor1.Focus();
        }

        /// <summary>
        /// Resets the form to new-entry state first, then SammeltischVergeben runs on the reset
        /// form.
        /// </summary>
        private void ubtnNeu_Click(object sender, EventArgs e)
        {
            SetToStatusNeu(false);
            SammeltischVergeben();
        }
    }
}
