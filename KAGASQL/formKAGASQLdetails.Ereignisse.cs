/*
 * Checks and outputs one guest record in a detail form, and tidies the form up when it closes.
 * Sammeltisch_pruefen runs two lookups on kaketisql through the shared cmd, _dr and sSQL fields
 * before it accepts a new collective-table number, and puts the old number back if it refuses. The
 * output button saves first, then fills two in-memory tables from the form controls and passes
 * them to a Stimulsoft report for the screen or the printer. Closing releases the record lock,
 * blanks the fields and empties the combo lists. The focus handlers share bAlreadyFocused so that
 * a field's text is selected once on entry, whether it is reached by keyboard, mouse or page keys.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using XTextBox;
using kalog;
using kalock;
using BtLib;
using Exception = System.Exception;
using kahelp;

namespace KAGASQL
{
    public partial class formKAGASQLdetails : Form
    {
        /// <summary>
        /// Returns true when the number typed into xtbSammeltisch may be accepted, and false after
        /// showing a message. An unchanged number passes without a query. Otherwise the current
        /// number decSammeltisch must have no row in kaketisql, and the new number must have none
        /// either. For example, a change from 5 to 7 is refused if table 5 still has a row or table
        /// 7 is already taken.
        /// </summary>
        private bool Sammeltisch_pruefen()
        {
            // This comparison runs before the try block, so text that does not parse as a decimal
            // throws to the caller rather than being reported here.
            if (Convert.ToDecimal(xtbSammeltisch.Text) == decSammeltisch) return true;

            try
            {
                // Belegung Sammeltisch 00
                sSQL = "SELECT ketisqltinr FROM kaketisql WHERE ketisqltinr = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add(new PsqlParameter("ketisqltinr", decSammeltisch));
                _dr = cmd.ExecuteReader();
                // Read moves to the first row if there is one; only HasRows decides the outcome,
                // and the column value is never used.
                _dr.Read();
                if (_dr.HasRows)
                {
                    // The reader is closed on every path before cmd is reused for the next query.
                    _dr.Close();
                    // Tisch/Konto {0} zuerst abrechnen (Sammelbediener 10)
                    formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen._KAGASQL,
                                                         "Sie müssen Tisch/Konto " + decSammeltisch.ToString() + " zuerst abrechnen" + "\n(Sammelbediener 10)",
                                                        MessageBoxButtons.OK);
                    // On refusal the text box is set back to decSammeltisch, so the rejected
                    // number does not stay on screen.
                    xtbSammeltisch.Text = decSammeltisch.ToString();
                    return false;
                }
                _dr.Close();
                // Sammeltisch bereits belegt?
                sSQL = "SELECT ketisqltinr FROM kaketisql WHERE ketisqltinr = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                // The same text already converted in the comparison above is parsed again here as
                // the lookup key.
                cmd.Parameters.Add(new PsqlParameter("ketisqltinr", decimal.Parse(xtbSammeltisch.Text)));
                _dr = cmd.ExecuteReader();
                _dr.Read();
                if (_dr.HasRows)
                {
                    _dr.Close();
                    // Sammeltisch {0} ist bereits belegt.\nZuweisung nicht möglich.
                    formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen._KAGASQL,
                                                         "Sammeltisch " + xtbSammeltisch.Text + " ist bereits belegt." + "\nZuweisung nicht möglich.",
                                                         MessageBoxButtons.OK);
                    xtbSammeltisch.Text = decSammeltisch.ToString();
                    return false;
                }
                _dr.Close();
                return true;
            }
            catch (PsqlException ex)
            {
                // Database and other errors are shown and count as a refusal, but they leave
                // xtbSammeltisch as typed, unlike the two refusal branches.
                formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen._KAGASQL, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen._KAGASQL, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        #region EventHandler

        #region Bearbeitungsknoepfe

        /// <summary>
        /// Calls the save handler directly first, then builds the report from the current control
        /// contents, not from the database.
        /// </summary>
        private void uBtnAusgabe_Click(object sender, EventArgs e)
        {
            uBtnSpeichern_Click(uBtnSpeichern, new EventArgs());

            Stimulsoft.Report.StiReport _sr = new Stimulsoft.Report.StiReport();
            DataTable _dt1 = new DataTable("kagasql");
            DataTable _dt2 = new DataTable("StatischeFelder");
            string sAnrede, sTitel;
            // Relative path, resolved against the process working directory.
            // The leading .\ lets Mono's path mapping find it.
            string Report = ".\\Reports\\DA4_GaestekarteiDetails.mrt";
            // If the layout file is missing, the method returns after a message, but the save
            // above has already run.
            if (!System.IO.File.Exists(Report))
            {
                // Datei nicht vorhanden: {0}
                formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen._KAGASQL,
                                                     "Datei nicht vorhanden: " + Report,
                                                     MessageBoxButtons.OK);
                return;
            }
            _sr.Load(Report);

            // The order of these columns sets the order of the values passed to Rows.Add below;
            // the report receives the tables by their names "kagasql" and "StatischeFelder".
            _dt1.Columns.Add("KurzBez", typeof(string));
            _dt1.Columns.Add("Anrede", typeof(string));
            _dt1.Columns.Add("Titel", typeof(string));
            _dt1.Columns.Add("Name", typeof(string));
            _dt1.Columns.Add("Vorname", typeof(string));
            _dt1.Columns.Add("Name_2", typeof(string));
            _dt1.Columns.Add("Adresse", typeof(string));
            _dt1.Columns.Add("Staat", typeof(string));
            _dt1.Columns.Add("PLZ", typeof(string));
            _dt1.Columns.Add("Ort", typeof(string));
            _dt1.Columns.Add("Telefon", typeof(string));
            _dt1.Columns.Add("Fax", typeof(string));
            _dt1.Columns.Add("Email", typeof(string));
            _dt1.Columns.Add("BemerkungLang", typeof(string));

            // Index 0 stands for no selection and gives an empty string. Any other entry keeps
            // only the text from two characters past the first "|", so "01 | Herr" becomes "Herr".
            // Text without a "|" gets IndexOf -1 and loses only its first character.
            if (uComboEditorAnrede.SelectedIndex == 0)
                sAnrede = string.Empty;
            else
                sAnrede = uComboEditorAnrede.Text.Substring(uComboEditorAnrede.Text.IndexOf("|") + 2);

            if (uComboEditorTitel.SelectedIndex == 0)
                sTitel = string.Empty;
            else
                sTitel = uComboEditorTitel.Text.Substring(uComboEditorTitel.Text.IndexOf("|") + 2);

            _dt1.Rows.Add(xtbKurzbez.Text,
                          sAnrede,
                          sTitel,        
                          tbNachname.Text,
                          tbVorname.Text,
                          tbName2.Text,        
                          tbAdresse.Text,
                          uComboEditorStaat.Text,
                          xtbPLZ.Text,
                          tbOrt.Text,
                          tbTelefon.Text,
                          tbFax.Text,
                          tbEmail.Text,
                          ultraTextEditor1.Text);

            // The second table holds a single row with the licence holder name taken from the main
            // form's helper.
            _dt2.Columns.Add(new DataColumn("Lizenzname"));
            _dt2.Rows.Add(formKAGASQL.help.FaName);

            // Registration and rendering errors are shown but do not stop the method, so Show or
            // Print below still runs on the report.
            try
            {
                _sr.RegData(_dt1);
                _sr.RegData(_dt2);
                _sr.Render(false);
            }
            catch (Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen._KAGASQL,
                                                                ex, MessageBoxButtons.OK);

            }

            if (rbAusgabeBildschirm.Checked)
            {
                // A missing or unreadable localization file is silently ignored.
                try
                {
                    Stimulsoft.Report.StiConfig.LoadLocalization("Localization\\de.xml");
                }
                catch
                { }
                _sr.Show();
            }
            else
            {
                // Any choice other than the screen radio button sends the report to the printer.
                _sr.Print();
            }
        }
        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            // Closing raises formKAGASQLdetails_FormClosing, which releases the lock and resets
            // the form.
            this.Close();
        }

        #endregion Bearbeitungsknoepfe 

        /// <summary>
        /// Releases the edit lock held under sKurzbez in the _gasql lock table when a key is set.
        /// Lock errors are shown but never cancel the close, and the finally block resets the form
        /// in every case.
        /// </summary>
        private void formKAGASQLdetails_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Sperre wieder freigeben
                if (sKurzbez != string.Empty)
                {
                    formKAGASQL.help.kalock.Delete_lock(sKurzbez, clsKalock.enumTabellen._gasql);
                }
            }
            catch (PsqlException ex)
            {
                formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen._KAGASQL, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen._KAGASQL, ex, MessageBoxButtons.OK);
            }
            finally
            {
                // Felder_leeren runs first, while the combos still hold the items it selects index
                // 0 in; the item lists are emptied only afterwards.
                Felder_leeren();

                // clear comboBoxen
                uComboEditorAnrede.Items.Clear();
                uComboEditorTitel.Items.Clear();
                uComboEditorStaat.Items.Clear();
                uComboEditorWG1.Items.Clear();
                uComboEditorWG2.Items.Clear();
                uComboEditorWG3.Items.Clear();
                uComboEditorWG4.Items.Clear();
                uComboEditorWG5.Items.Clear();

                // clear Listview
                ulvMotive.Items.Clear();


                // Fenstergroesse wiederherstellen
                formKAGASQL.help.SetWindowStateLocationSize(false, _form, this);
            }
        }

        /// <summary>
        /// Blanks the balance labels, resets the combos and unchecks every motive, then walks the
        /// control tree. The path is form, UltraTabControl, tab page, group box, children, with one
        /// more nested group-box level that is searched for check editors only. TextBox, XTextBox
        /// and UltraCheckEditor controls placed directly on a tab page are cleared as well.
        /// Controls outside a tab control, or nested deeper, are left as they are.
        /// </summary>
        private void Felder_leeren()
        {
            #region Kontostand löschen
            ulblBisherVerrechnet.Text = string.Empty;
            ulblSaldoTisch.Text = string.Empty;
            ulblSaldoSammeltisch.Text = string.Empty;
            ulblChipSaldo.Text = string.Empty;
            #endregion

            #region Komboboxen
            uComboEditorAnrede.SelectedIndex = 0;
            uComboEditorTitel.SelectedIndex = 0;
            // Staat is cleared to no selection rather than to index 0, unlike the other combos.
            uComboEditorStaat.SelectedItem = null;
            ulvMotive.Items.SetCheckState(CheckState.Unchecked);
            lblGast.Text = string.Empty;
            ultraTextEditor1.Text = string.Empty;
            uComboEditorWG1.SelectedIndex = 0;
            uComboEditorWG2.SelectedIndex = 0;
            uComboEditorWG3.SelectedIndex = 0;
            uComboEditorWG4.SelectedIndex = 0;
            uComboEditorWG5.SelectedIndex = 0;
            #endregion

            #region Textboxen und Checkboxen
            foreach (Control control in this.Controls)
            {
                if (control is Infragistics.Win.UltraWinTabControl.UltraTabControl)
                {
                    foreach (Control controlPage in control.Controls)
                    {
                        if (controlPage is Infragistics.Win.UltraWinTabControl.UltraTabPageControl)
                        {
                            foreach (Control controlGridKontakt in controlPage.Controls)
                            {
                                if (controlGridKontakt is Infragistics.Win.Misc.UltraGroupBox)
                                {
                                    foreach (Control controlbox in controlGridKontakt.Controls)
                                    {
                                        // The type tests are separate ifs, so a control that
                                        // matches more than one test is handled by each of them.
                                        if (controlbox is TextBox)
                                            ((TextBox)controlbox).Text = string.Empty;
                                        if (controlbox is XTextBox.XTextBox)
                                            ((XTextBox.XTextBox)controlbox).Text = string.Empty;
                                        if (controlbox is Infragistics.Win.UltraWinEditors.UltraCheckEditor)
                                            ((Infragistics.Win.UltraWinEditors.UltraCheckEditor)controlbox).Checked = false;
                                        if (controlbox is Infragistics.Win.Misc.UltraGroupBox)
                                        {
                                            foreach (Control controlGridKontaktOption in controlbox.Controls)
                                            {
                                                if (controlGridKontaktOption is Infragistics.Win.UltraWinEditors.UltraCheckEditor) 
                                                    ((Infragistics.Win.UltraWinEditors.UltraCheckEditor)controlGridKontaktOption).Checked = false;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    if (controlGridKontakt is TextBox)
                                        ((TextBox)controlGridKontakt).Text = string.Empty;
                                    if (controlGridKontakt is XTextBox.XTextBox)
                                        ((XTextBox.XTextBox)controlGridKontakt).Text = string.Empty;
                                    if (controlGridKontakt is Infragistics.Win.UltraWinEditors.UltraCheckEditor)
                                        ((Infragistics.Win.UltraWinEditors.UltraCheckEditor)controlGridKontakt).Checked = false;

                                }
                            }
                        }
                    }
                }
            }
            #endregion
        }




        /// <summary>
        /// Leaving any wired field resets the focus flag so that the next entry selects again. Only
        /// the short-name box xtbKurzbez is validated on leave, through KurzBez_pruefen.
        /// </summary>
        private void textBox_Leave(object sender, EventArgs e)
        {
            bAlreadyFocused = false;
            if (sender == xtbKurzbez) KurzBez_pruefen();
        }

        /// <summary>
        /// Selects all only when focus arrives with no mouse button pressed, which is keyboard
        /// entry. For a mouse click, the click itself would place the caret after Enter, so
        /// selection is left to textBox_MouseUp, which finds bAlreadyFocused still false. The
        /// sender must be an UltraDateTimeEditor or a TextBox; any other type throws on the cast.
        /// </summary>
        private void textBox_Enter(object sender, System.EventArgs e)
        {
            if (System.Windows.Forms.Control.MouseButtons == MouseButtons.None)
            {
                if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor) 
                    ((Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)sender).SelectAll();
                else
                    ((TextBox)sender).SelectAll();
                bAlreadyFocused = true;
            }
        }

        /// <summary>
        /// On the first mouse-up after entering by click, the whole text is selected, unless the
        /// user dragged a selection, which a non-zero SelectionLength keeps. Setting
        /// bAlreadyFocused afterwards lets later clicks place the caret normally until
        /// textBox_Leave clears the flag.
        /// </summary>
        private void textBox_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)
            {
                if (!bAlreadyFocused && ((Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)sender).SelectionLength == 0)
                {
                    ((Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)sender).SelectAll();
                    bAlreadyFocused = true;
                }
            }
            else
            {
                if (!bAlreadyFocused && ((TextBox)sender).SelectionLength == 0)
                {
                    ((TextBox)sender).SelectAll();
                    bAlreadyFocused = true;
                }
            }
        }

        /// <summary>
        /// Page keys select all on every release, whatever the state of bAlreadyFocused.
        /// </summary>
        private void textBox_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyValue == (int)Keys.PageUp || e.KeyValue == (int)Keys.PageDown)
            {
                // we have JUST gotten focus on page up/down, but since pg up/down doesn't
                // give us the MouseUp event, we get no chance to select all
                // instead we process it now
                if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)
                    ((Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)sender).SelectAll();
                else
                    ((TextBox)sender).SelectAll();
            }
        }
        #endregion EventHandler

        /// <summary>
        /// Disposes the designer components container only on explicit disposal, not from a
        /// finalizer, and then lets the base Form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
