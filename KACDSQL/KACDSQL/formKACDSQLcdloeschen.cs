/*
 * Deletes every chip record whose number lies in the range typed into the two boxes, removing each
 * one from both kacdsql and kacdarsql through the command object taken from the owning form. One
 * button first runs the deletion and is then relabelled, so that a second click closes the dialog.
 * The remaining handlers select a box's whole text when it gains focus by keyboard or mouse.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Windows.Forms;
using XTextBox;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinProgressBar;

namespace KACDSQL
{
    public partial class formKACDSQLcdloeschen : Form
    {
        public formKACDSQLcdloeschen(formKACDSQL _form)
        {
            // The dialog keeps the owning form's command, so the CommandText and Parameters set
            // here stay on that command afterwards.
            this.cmd = _form.cmd;
            InitializeComponent();
        }
        private void formKACDSQLcdloeschen_Load(object sender, EventArgs e)
        {
            XTextBox_alle_formatieren();
        }
        /// <summary>
        /// Only direct children of the form are reached, so an XTextBox placed inside a container
        /// would stay unformatted.
        /// </summary>
        private void XTextBox_alle_formatieren()
        {
            // Alle XTextBoxen anpassen für Sprachdifferenzen:
            foreach (Control ctrl in Controls)
            {
                if (ctrl is XTextBox.XTextBox)
                {
                    ((XTextBox.XTextBox)ctrl).FormateXTextBox();
                }
            }
        }
        private void Chipdaten_loeschen()
        {
            // The boxes show group separators, so these are stripped before parsing; for example,
            // "1.234" with "." as separator parses as 1234.
            int iChipVon = int.Parse(xtbChipVon.Text.Replace(formKACDSQL.sGroupSep, ""));
            int iChipBis = int.Parse(xtbChipBis.Text.Replace(formKACDSQL.sGroupSep, ""));
            // An upper bound of 0 or one below the lower bound (from 50 to 10, say) returns focus
            // to that box without any message.
            if (iChipBis == 0 || iChipBis < iChipVon)
            {
                xtbChipBis.Focus();
                return;
            }
            DialogResult dr = formKACDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.kacdsql, "Chipdetails wirklich löschen?", MessageBoxButtons.YesNo);
            if (dr == DialogResult.No) return;

            int iAnzahl = 0;
            int iAnzahl_Fertig = 0;
            // This is the next percentage threshold at which the bar advances, starting at one
            // Step (5) and rising by Step each time.
            int iProzent = ultraProgressBar1.Step;
            int iProzentWert = 0;
            int iAnzahlUebersprungen = 0;
            List<int> lCDChipNummern = new List<int>();
            // All matching numbers are read into a list first, and the reader is closed before the
            // same command runs the deletes.
            sSQL = "SELECT cdnr FROM kacdsql WHERE cdnr BETWEEN " + iChipVon + " AND " + iChipBis;
            cmd.CommandText = sSQL;
            cmd.Parameters.Clear();
            try
            {
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    lCDChipNummern.Add(Convert.ToInt32(_dr.GetValue(0)));
                }
                _dr.Close();
                iAnzahl = lCDChipNummern.Count;

                for (int i = 0; i < lCDChipNummern.Count; i++)
                {
                    string sCDNr = lCDChipNummern[i].ToString();
                    // If a chip is locked, Abort counts it as skipped and stops the loop, leaving
                    // later chips uncounted. Retry lowers i so the same chip is checked again, and
                    // Ignore counts it as skipped and moves on.
                    if (formKACDSQL.help.kalock.Check_lock_exists(sCDNr.ToString() , kalock.clsKalock.enumTabellen.mascsql) == true)
                    {
                        dr = formKACDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.kacdsql, "Chip " + sCDNr + " ist gesperrt!", MessageBoxButtons.AbortRetryIgnore);
                        if (dr == DialogResult.Abort) { iAnzahl_Fertig++; iAnzahlUebersprungen++; break; }
                        if (dr == DialogResult.Retry) { i--; continue; }
                        if (dr == DialogResult.Ignore) { iAnzahl_Fertig++; iAnzahlUebersprungen++; continue; }
                    }
                    cmd.Parameters.Clear();
                    // The same number is deleted from kacdsql by cdnr and from kacdarsql by
                    // cdarnr.
                    sSQL = "DELETE kacdsql WHERE cdnr = " + sCDNr;
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                    sSQL = "DELETE kacdarsql WHERE cdarnr = " + sCDNr;
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                    // ProgressBar mit dem gelöschten Datensatz aktualisieren:
                    iAnzahl_Fertig++;
                    // With 40 records, after 3 are done the value is 7.5, which Convert.ToInt32
                    // rounds to 8. Since 8 ≥ 5 the bar steps once and the threshold moves to 10.
                    iProzentWert = Convert.ToInt32((double)iAnzahl_Fertig / iAnzahl * 100);
                    // Shows at most one step per record, so with fewer than 20 records the bar
                    // lags behind the percentage; setting Value to Maximum after the loop fills it.
                    if (iProzentWert >= iProzent)
                    {
                        ulblLoeschen.Text = "Lösche Chipdaten: " + iProzentWert.ToString() + "%";
                        ultraProgressBar1.PerformStep();
                        iProzent = iProzent + ultraProgressBar1.Step;
                        // Lets the label and the bar repaint while the loop still holds the UI
                        // thread.
                        Application.DoEvents();
                    }
                }
            }
            catch (PsqlException _PsqlException)
            {
                // After an error the method falls through to the summary, so the counts cover only
                // the records handled before the failure.
                formKACDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.kacdsql, _PsqlException, MessageBoxButtons.OK);
            }
            catch (Exception _Exception)
            {
                formKACDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.kacdsql, _Exception, MessageBoxButtons.OK);
            }
            // Skipped records were also counted as done, so they are subtracted here; 10 selected
            // with 2 ignored gives "8 von 10".
            string sAnzahl = (iAnzahl_Fertig - iAnzahlUebersprungen).ToString() + " von " + iAnzahl.ToString() + " ausgewählten Datensätzen gelöscht.";
            if (iAnzahlUebersprungen == 1) sAnzahl = sAnzahl + "\n" + iAnzahlUebersprungen.ToString() + " Datensatz übersprungen.";
            if (iAnzahlUebersprungen > 1) sAnzahl = sAnzahl + "\n" + iAnzahlUebersprungen.ToString() + " Datensätze übersprungen.";
            ulblLoeschen.Text = sAnzahl;
            formKACDSQL.help.log.Logfiles_write(kalog.clsKalog.enumTabellen.kacdsql, sAnzahl);
            ultraProgressBar1.Value = ultraProgressBar1.Maximum;
            ubtnLoeschen.Text = "OK";
            ubtnLoeschen.Enabled = true;
            // This is set whenever the method reaches its end, including after an exception, but
            // not when validation fails or the confirmation is declined.
            bRefresh = true;
        }
        private void ubtnLoeschen_Click(object sender, EventArgs e)
        {
            // The action depends on the exact caption, which Chipdaten_loeschen changes to "OK"
            // after a run.
            if (ubtnLoeschen.Text == "Löschen")
            {
                // Chipdaten löschen
                Chipdaten_loeschen();
            }
            else
            {
                formKACDSQL.help.log.Logfiles_write(kalog.clsKalog.enumTabellen.kacdsql, "Antwort: OK");
                Close();
            }
        }
        private void tb_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyValue == (int)Keys.Enter)
            {
                // Pressing Enter in either box acts like a click, so after a run it closes the
                // dialog.
                ubtnLoeschen_Click(new Object(), new EventArgs());
            }
        }
        private void textBox_Leave(object sender, EventArgs e)
        {
            bAlreadyFocused = false;
        }
        private void textBox_Enter(object sender, EventArgs e)
        {
            // When focus arrives by mouse a button is still held, so selection is left to MouseUp;
            // otherwise the text is selected at once.
            if(Control.MouseButtons==MouseButtons.None)
            {
                ((TextBox)sender).SelectAll();
                bAlreadyFocused = true;
            }
        }
        private void textBox_MouseUp(object sender, MouseEventArgs e)
        {
            // Selects everything only on the first click after focus and only if no text was
            // dragged; Leave resets the flag.
            if (!bAlreadyFocused && ((TextBox)sender).SelectionLength == 0)
            {
                bAlreadyFocused = true;
                ((TextBox)sender).SelectAll();
            }
        }
        private void textBox_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyValue == (int)Keys.PageUp || e.KeyValue == (int)Keys.PageDown)
            {
                ((TextBox)sender).SelectAll();
            }
        }
    }
}
