/*
 * Turns the booking dialog's edit fields into pipe-separated command lines and hands each one,
 * with a command word such as "OK", "BEENDEN", "BUDISP" or "C", to
 * KassePelrivexFilePCOM.WriteKasseFile. ChipAbbuchen writes a value to a chip through the reader
 * picked by the trimmed Chipleser setting. It then reads the chip back and sends either "OK" or a
 * "C" line that asks the user whether to retry. SetPollingModeChipLeser and
 * DisablePollingModeChipLeser start and stop the tgChipleser timer for the same reader letters,
 * and deactivating the form stops polling. The handlers share form state such as isClosingOK,
 * umschalt, lockReadChip, isChipStatusSent and the timers tmTg and tgChipleser.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using PelrivexIni;
using ExtendedTextBox;
using KassePelrivexBoniersystem.Utilities;
using KassePelrivexBoniersystem.Datenbank;
using CMSystemUpdaterFileCopy;
using Tischplan;
using GALVONIA.WaiterKey;
using System.Drawing.Drawing2D;
using System.Windows.Forms.Integration;
using MouseKeyboardLibrary;
using KassePelrivexBoniersystem.Forms;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {

        #region BEditBez GotFocus

        /// <summary>
        /// Builds the line "Retr|sign|quantity|price|name|displayprice|sort" and sends it as "OK"
        /// without closing the form. A quantity that is not a number makes the double.Parse in the
        /// sign check throw. The catch then logs and shows the message, and nothing is written.
        /// </summary>
        private void btnEditOK_Click(object sender, EventArgs e)
        {
            string zeile = string.Empty;

            // The sign travels in its own field because the quantity field below is always written
            // without a sign.
            string sPlusMinus = "+";
            string sPreisAnzeige = string.Empty;

            try
            {

                #region BEditBez OK Click INFO

                //'######### OK Funktion ##########################################
                //' zum Übergeben der Bonierdaten an das Boniersystem

                #endregion ok func info

                if (double.Parse(txtEditMenge.Text) < 0) sPlusMinus = "-";

                // Both numbers default to 0, so a price text that TryParse rejects is sent as
                // "0000000".
                double value1 = 0;
                int menge = 0;

                double value = 0;
                int preis = 0;

                if (double.TryParse(txtEditMenge.Text, out value1))
                {
                    // Scales the quantity to thousandths and drops the sign. For example, -1.2345
                    // becomes -1234.5, Round to three decimals keeps -1234.5, the int cast
                    // truncates it to -1234, and Math.Abs gives 1234.
                    menge = Math.Abs((int)Math.Round(double.Parse(txtEditMenge.Text) * 1000, 3));
                }

                if (double.TryParse(txtEditPreis.Text, out value))
                {
                    // Scales the price to hundredths, and the int cast truncates rather than
                    // rounds. For example, 3.999 becomes 399.9, which Round to two decimals keeps,
                    // and the cast makes it 399. The price keeps its sign.
                    preis = (int)Math.Round(double.Parse(txtEditPreis.Text) * 100, 2);
                }

                if (menge < 0)
                    menge = menge * -1;

                // D7 zero-pads to seven digits, so 1234 becomes "0001234" and 399 becomes
                // "0000399". A value over 9,999,999 is written with more digits.
                string swertMenge = string.Format("{0:D7}", menge);
                string spreiswert = string.Format("{0:D7}", preis);

                // The combo text "Preis" counts as no choice, and then the display-price field
                // stays empty.
                if (cboEditPreis.Text != "Preis")
                {
                    sPreisAnzeige = cboEditPreis.Text;
                }

                // The sort code is the numeric part before the first '-' of the combo text, but
                // only when KasseDaten exists, the combo is enabled and Bonsortierung is on. For
                // example, "3-Getränke" gives "03". Otherwise the code is the combo's Tag as text,
                // or "00" when the Tag is null.
                string sBonsort = "00";
                if (_MKD.KasseDaten != null)
                {
                    if (cboEditBonsort.Enabled && _MKD.KasseDaten.Bonsortierung)
                    {
                        // If the text before '-' is not an integer, int.Parse throws, and the
                        // catch below reports it without writing anything.
                        string[] bonsortiereung = cboEditBonsort.Text.Split('-');
                        sBonsort = string.Format("{0:D2}", int.Parse(bonsortiereung[0]));
                    }
                    else
                    {
                        if (cboEditBonsort.Tag != null)
                            sBonsort = cboEditBonsort.Tag.ToString();
                        else
                            sBonsort = "00";
                    }
                }
                else
                {
                    if (cboEditBonsort.Tag != null)
                        sBonsort = cboEditBonsort.Tag.ToString();
                    else
                        sBonsort = "00";

                }

                // The field order and the seven-digit widths are what the receiving side of the
                // "OK" command gets. Bez is trimmed but Retr is sent as typed.
                zeile = txtEditRetr.Text + "|" + sPlusMinus + "|" + swertMenge + "|" + spreiswert + "|" + txtEditBez.Text.Trim() + "|" + sPreisAnzeige + "|" + sBonsort;

                KassePelrivexFilePCOM.WriteKasseFile("OK", zeile, _MKD.WS);

            }
            catch (Exception err)
            {
                // The clsLogException is created only for its logging; the user sees the raw
                // exception message.
                clsLogException fehler = new clsLogException(err, clsVariablen.Workstation);
                MessageBox.Show(err.Message, "Bonierfenster");
            }
        }

        /// <summary>
        /// Toggles the umschalt flag and shows the on state in red; oldColor restores the button's
        /// normal color.
        /// </summary>
        private void btnUmschalt_Click(object sender, EventArgs e)
        {
            if (umschalt)
            {
                umschalt = false;
                btnUmschalt.BackColor = oldColor;
            }
            else
            {
                umschalt = true;
                btnUmschalt.BackColor = Color.Red;
            }
        }

        /// <summary>
        /// Focuses extBoxAend first so that SendKeys delivers the key to it. Tag "B" sends the
        /// numpad minus and Tag "A" sends numpad plus; any other Tag sends nothing. A null Tag
        /// throws, and the exception is logged and shown.
        /// </summary>
        private void btnEditPlusMinus_Click(object sender, EventArgs e)
        {
            try
            {
                if (extBoxAend.Tag.ToString() == "B")
                {
                    extBoxAend.Focus();
                    System.Windows.Forms.SendKeys.Send("{SUBTRACT}");
                }

                if (extBoxAend.Tag.ToString() == "A")
                {
                    extBoxAend.Focus();
                    System.Windows.Forms.SendKeys.Send("{ADD}");
                }
            }
            catch (Exception err)
            {
                clsLogException fehler = new clsLogException(err, clsVariablen.Workstation);
                MessageBox.Show(err.Message, "Bonierfenster");
            }
        }


        /// <summary>
        /// Encodes the edit fields exactly like btnEditOK_Click but sends them as "BEENDEN", then
        /// marks a regular close and closes the form.
        /// </summary>
        private void btnSchließen_Click(object sender, EventArgs e)
        {
            string beendenZeile = string.Empty;
            string sVorzeichen = "+";
            string sAnzeigePreis = string.Empty;

            try
            {
                // Non-numeric quantity text throws here and the form stays open, but the finally
                // block still runs.
                if (double.Parse(txtEditMenge.Text) < 0) sVorzeichen = "-";

                double mengeWert = 0;
                int mengeInt = 0;
                double preisWert = 0;
                int preisInt = 0;

                // Same scaling as in the OK handler: quantity to absolute thousandths, and price
                // to hundredths, truncated.
                if (double.TryParse(txtEditMenge.Text, out mengeWert))
                    mengeInt = Math.Abs((int)Math.Round(double.Parse(txtEditMenge.Text) * 1000, 3));

                if (double.TryParse(txtEditPreis.Text, out preisWert))
                    preisInt = (int)Math.Round(double.Parse(txtEditPreis.Text) * 100, 2);

                if (mengeInt < 0)
                    mengeInt = mengeInt * -1;

                string sMenge = string.Format("{0:D7}", mengeInt);
                string sPreis = string.Format("{0:D7}", preisInt);

                if (cboEditPreis.Text != "Preis")
                    sAnzeigePreis = cboEditPreis.Text;

                string sSortierung = "00";
                // This single condition gives the same result as the nested branches in the OK
                // handler. The numeric prefix before '-' is used only when all three checks pass;
                // otherwise the Tag or "00" is used.
                if (_MKD.KasseDaten != null && cboEditBonsort.Enabled && _MKD.KasseDaten.Bonsortierung)
                {
                    string[] sortTeile = cboEditBonsort.Text.Split('-');
                    sSortierung = string.Format("{0:D2}", int.Parse(sortTeile[0]));
                }
                else
                {
                    sSortierung = cboEditBonsort.Tag != null ? cboEditBonsort.Tag.ToString() : "00";
                }

                beendenZeile = txtEditRetr.Text + "|" + sVorzeichen + "|" + sMenge + "|" + sPreis + "|" + txtEditBez.Text.Trim() + "|" + sAnzeigePreis + "|" + sSortierung;

                // The write comes before isClosingOK and Close, so a failed write leaves the form
                // open.
                KassePelrivexFilePCOM.WriteKasseFile("BEENDEN", beendenZeile, _MKD.WS);
                // Set before Close() so the flag is already true when the form's closing events
                // run.
                isClosingOK = true;
                Close();
            }
            catch (Exception err)
            {
                clsLogException fehler = new clsLogException(err, clsVariablen.Workstation);
                MessageBox.Show(err.Message, "Bonierfenster");
            }
            finally
            {
                // Runs on success and on error. It re-enables the lock timer whenever
                // SchlossAktiviert is set, and it reads _MKD.KasseDaten without the null check
                // used above.
                if (_MKD.KasseDaten.SchlossAktiviert)
                    _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
            }
        }


        /// <summary>
        /// Sends the unmodified Retr text under the command "BUDISP".
        /// </summary>
        private void btnEditZimmer_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("BUDISP", txtEditRetr.Text, _MKD.WS);
        }

        /// <summary>
        /// Before opening the card dialog, writes each busy flag that is currently set to the log.
        /// This leaves a record of which operations were running when the button was pressed.
        /// </summary>
        private void btnKarte_Click(object sender, EventArgs e)
        {
            if (isBonierungAktiv) WriteLog.WriteLogFileOM("isBonierungAktiv=true");
            if (isStornoAktiv) WriteLog.WriteLogFileOM("isStornoAktiv=true");
            if (isUpDown) WriteLog.WriteLogFileOM("isUpDown=true");
            if (isPreiseRefreshAktiv) WriteLog.WriteLogFileOM("isPreisRefreshAktiv=true");
            if (isLoading) WriteLog.WriteLogFileOM("isLoading=true");
            if (lockReadChip) WriteLog.WriteLogFileOM("lockReadChip=true");
            if (isChipPolling) WriteLog.WriteLogFileOM("isChipPolling=true");
        
            try
            {
                // The card dialog gets format type 1 for an isFassungsTisch table and 0 otherwise.
                int bonierFormatType = 0;
                if (isFassungsTisch)
                    bonierFormatType = 1;

                // tmTg is stopped while the modal dialog is open; the finally block decides
                // whether it starts again.
                tmTg.Enabled = false;
                DboxZlDisp dbZimmer = new DboxZlDisp(_MKD, bonierFormatType);

                dbZimmer.ShowDialog();

                // The result comes from the dialog's ClosingResult property, not from the value
                // ShowDialog returns.
                DialogResult aResult = dbZimmer.ClosingResult;

                if (aResult == DialogResult.OK)
                {
                    // The selected card is sent under "PBTXTNR07" with clsVariablen.Workstation,
                    // not with _MKD.WS as the other writes in this class use.
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR07", dbZimmer.selectedKarte, clsVariablen.Workstation);
                    
                    //Info, damit die Tischbelegung nicht zurückgesetzt wird!
                    clsVariablen.BonierSparteButton = null;
                    // Only the OK path closes the booking form; a cancelled dialog resets the
                    // quantity entry and keeps the form open.
                    isClosingOK = true;
                    Close();
                }
                else
                {
                    ResetMengenEingabe();
                }


            }
            catch (Exception err)
            {
                clsLogException fehler = new clsLogException(err, clsVariablen.Workstation);
                MessageBox.Show(err.Message, "Bonierfenster");
            }
            finally
            {
                // Restarts tmTg only if an auto-leave time is set, or if a manual-login time is
                // set while the lock is inactive or deactivated. vglDateTime is reset to now so
                // that the waiting time counts from the moment the dialog closed.
                if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 ||
                    (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated)))
                {
                    tmTg.Enabled = true;
                    vglDateTime = DateTime.Now;
                }
                // Cleared in every case, including after an exception.
                clsVariablen.bNoPollingKey = false;
            }

        }


        /// <summary>
        /// Selects the whole text on click so that the next typed input replaces it.
        /// </summary>
        private void txtEditRetr_MouseClick(object sender, MouseEventArgs e)
        {
            (sender as TextBox).SelectionStart = 0;
            (sender as TextBox).Select(0, (sender as TextBox).Text.Length);
        }


        /// <summary>
        /// Opens the list on a plain click so that touch users need not hit the arrow.
        /// </summary>
        private void cboEditPreis_Click(object sender, EventArgs e)
        {
            cboEditPreis.DroppedDown = true;
        }

        /// <summary>
        /// Escape is routed to the cancel handler; other keys pass through unchanged.
        /// </summary>
        private void txtEditRetr_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.btnEditAbbrechen_Click(sender, new EventArgs());
            }
        }

        /// <summary>
        /// Has no body, so a price selection triggers nothing here.
        /// </summary>
        private void cboEditPreis_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// When the form loses activation, it stops the keyboard hook, chip polling and the
        /// click-buffer timer. None of these is restarted in this handler.
        /// </summary>
        private void DboxBonieren_Deactivate(object sender, EventArgs e)
        {
            keyboardhook.Stop();
            DisablePollingModeChipLeser();
            tmClickBuffer.Enabled = false;
        }

        /// <summary>
        /// Returns the first row of GetKacd for the chip number wrapped in clsChipDetails. It
        /// returns null when no row is found or when the lookup throws; in the second case the
        /// exception is logged and no message is shown.
        /// </summary>
        private clsChipDetails GetChipDetails(Int64 chipnr)
        {
            try
            {
                System.Data.DataTable dt = clsVariablen.BtrvAccess.GetKacd(chipnr, true);
                if (dt.Rows.Count > 0)
                {
                    return new clsChipDetails(dt.Rows[0]);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            { 
                clsLogException err = new clsLogException(ex, clsVariablen.Workstation);
                return null;
            }
        }

        /// <summary>
        /// Prüft auf Chipfehler, ungültige Chips etc.
        /// </summary>
        /// <param name="chipnr">ChipNummer abhängig vom Chipleser</param>
        /// <returns>1=ungültig oder nicht gefunden, 2=gesperrt, sonst 3</returns>
        private int CheckChip(Int64 chipnr)
        {
            System.Data.DataTable dt;
            System.Data.DataRow r;

            try
            {
                dt = clsVariablen.BtrvAccess.GetKacd(chipnr, true);
                if (dt.Rows.Count > 0)
                {
                    r = dt.Rows[0];
                    // The values are compared as strings, so only exactly "1" counts as blocked; a
                    // blocked card returns 1, the same code as an unknown chip.
                    if (r["cdgesperrt"].ToString() == "1") return 1;//Wertkarte ungültig!
                    // Returns 2 only for the exact strings "1", "2" and "3" in cdabbuchen.
                    if (r["cdabbuchen"].ToString() == "1" || r["cdabbuchen"].ToString() == "2" || r["cdabbuchen"].ToString() == "3") return 2; //gesperrt!

                    return 3;
                }
                // Reached when GetKacd returns no rows.
                return 1;
            }
            catch (Exception ex)
            {
                clsLogException err = new clsLogException(ex, clsVariablen.Workstation);
                // Unlike GetChipDetails, a lookup error is also shown to the user, and then
                // treated like an invalid chip.
                MessageBox.Show("Fehler beim Auslesen der Chipnummer");
                return 1;
            }
        }

        /// <summary>
        /// Daten2 is split into fields: index 0 is the chip id checked by CheckSnr, index 1 is the
        /// sign and index 2 is the amount. The method has no try/catch, so a parse error or a
        /// missing field propagates to the caller. Letters G, B, C, P, S and any unlisted value do
        /// nothing and send nothing.
        /// </summary>
        public void ChipAbbuchen()
        {

            string zeile = string.Empty;

            switch (_MKD.KasseDaten.Chipleser.Trim())
            {
                case "M":
                    {
                        string[] SplitChipData = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);

                        // uint.Parse rejects negative or non-numeric ids with an exception.
                        uint iChipstate = uint.Parse(SplitChipData[0].Trim());

                        // The write is attempted only when CheckSnr accepts this chip id;
                        // otherwise a generic retry question is sent.
                        if (clsVariablen.m_mprChipLeser.CheckSnr(iChipstate))
                        {
                            uint iChipValue = uint.Parse(SplitChipData[2].Trim());

                            // A true result from SetVend is handled as a write failure.
                            if (clsVariablen.m_mprChipLeser.SetVend(iChipValue))
                            {
                                zeile = "Beim Abbuchen ist ein Fehler aufgetreten! Vorgang wiederholen?";
                                KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                            }
                            else
                            {
                                // A true result from ReadVend is likewise handled as a read
                                // failure.
                                if (clsVariablen.m_mprChipLeser.ReadVend())
                                {
                                    zeile = "Beim Lesen der Wertkarte ist ein Fehler aufgetreten. Vorgang wiederholen?";
                                    KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                                }
                                else
                                {
                                    // The write counts as successful only if the value read back
                                    // equals the value that was written. "OK" is then sent without
                                    // a data line.
                                    if (iChipValue == clsVariablen.m_mprChipLeser.UIntValue)
                                    {
                                        lblGastname.Text = "Wert wurde erfolgreich verändert!";
                                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                                    }
                                    else
                                    {
                                        zeile = "Der aktuelle Wert auf dem Chip " + clsVariablen.m_mprChipLeser.StrValue + " stimmt nicht mit dem neuen Wert überein. Vorgang wiederholen?";
                                        KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                                    }
                                }

                            }

                        }
                        else
                        {
                            zeile = "Ein Fehler ist aufgetreten: Wollen sie den Vorgang wiederholen?";
                            KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                        }

                        break;
                    }
                case "G":
                    {
                        break;
                    }
                case "B":
                    {
                        break;
                    }
                case "C":
                    {
                        break;
                    }
                case "P":
                    {
                        break;
                    }
                case "E":
                    {
                        // Same write, read-back and compare sequence as the "M" reader, using
                        // m_ChipEvis and its Value property.
                        string[] SplitChipData = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);

                        uint iChipstate = uint.Parse(SplitChipData[0].Trim());

                        if (clsVariablen.m_ChipEvis.CheckSnr(iChipstate))
                        {
                            uint iChipValue = uint.Parse(SplitChipData[2].Trim());

                            if (clsVariablen.m_ChipEvis.SetVend(iChipValue))
                            {
                                zeile = "Beim Abbuchen ist ein Fehler aufgetreten! Vorgang wiederholen?";
                                KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                            }
                            else
                            {
                                if (clsVariablen.m_ChipEvis.ReadVend())
                                {
                                    zeile = "Beim Lesen der Wertkarte ist ein Fehler aufgetreten. Vorgang wiederholen?";
                                    KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                                }
                                else
                                {
                                    if (iChipValue == clsVariablen.m_ChipEvis.Value)
                                    {
                                        lblGastname.Text = "Wert wurde erfolgreich verändert!";
                                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                                    }
                                    else
                                    {
                                        zeile = "Der aktuelle Wert auf dem Chip " + clsVariablen.m_ChipEvis.StrValue + " stimmt nicht mit dem neuen Wert überein. Vorgang wiederholen?";
                                        KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                                    }
                                }

                            }

                        }
                        else
                        {
                            zeile = "Ein Fehler ist aufgetreten: Wollen sie den Vorgang wiederholen?";
                            KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                        }

                        break;
                    }
                case "S":
                    {
                        break;
                    }
                case "F":
                    {
                        // Only index 2 of the split data is used; the sign and chip id are ignored
                        // for this reader.
                        string[] splitChipData = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);
                        decimal iChipValue = decimal.Parse(splitChipData[2].Trim());
                        // The amount is in hundredths and is divided as a decimal, so 1250 becomes
                        // 12.50 with no rounding loss.
                        decimal iBetrag = iChipValue / 100;

                        // When informACR89QOT is null, nothing is sent or shown.
                        if (clsVariablen.informACR89QOT != null)
                        {
                            lblChip.Text = "Betrag wird an das Terminal übergeben....";
                            if (_MKD.KasseDaten.SchlossAktiviert)
                            {
                                // Stops the lock timer before handing over the amount and opening
                                // the modal terminal window; it is not re-enabled here.
                                _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                            }
                            clsVariablen.informACR89QOT.Abbuchung(iBetrag);

                            _frmInform = new Forms.frmInformACR(_MKD, "A");
                            _frmInform.ShowDialog();

                        }
                        break;
                    }
                case "Z":
                    {
                        string[] splitChipData = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);

                        // Unlike the "M" and "E" readers, the id is parsed as int.
                        int iChipstate = int.Parse(splitChipData[0].Trim());

                        if (clsVariablen.m_ChipKaufmann.CheckSnr(iChipstate))
                        {
                            if(clsVariablen.isChipLogActivated)
                                WriteLog.WriteLogFileOM("Vom Chip wird abgebucht: ChipID: " + iChipstate.ToString());
                            
                            bool addsub = false;
                            // Only the exact "-" means subtract; any other sign text adds.
                            if (splitChipData[1].Trim() == "-") addsub = false; else addsub = true;
                            
                            int iChipValue = int.Parse(splitChipData[2].Trim());
                            int iNewValue = 0;
                            // The expected new value is computed from ChipValueRow as it stands
                            // before the write. For example, 5000 with "-" and 1250 gives 3750.
                            if (addsub)
                                iNewValue = clsVariablen.m_ChipKaufmann.ChipValueRow + iChipValue;
                            else
                                iNewValue = clsVariablen.m_ChipKaufmann.ChipValueRow - iChipValue;

                            if (clsVariablen.isChipLogActivated)
                            {
                                string logText = "Vom Chip wird fehlerhaft abgebucht-> ChipID: " + iChipstate.ToString() +
                                                 "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: "
                                                 + iChipValue.ToString() + " neuer Wert: " + iNewValue.ToString();
                                WriteLog.WriteLogFileOM(logText);
                            }

                            // The amount and direction go to WriteValue along with ChipUid. Any
                            // result other than RETURNOK sends a retry question and skips the
                            // read-back.
                            if (clsVariablen.m_ChipKaufmann.WriteValue(iChipValue, addsub, clsVariablen.m_ChipKaufmann.ChipUid) != EKaufmannLeserReturnOk.RETURNOK)
                            {
                                zeile = "Beim Abbuchen ist ein Fehler aufgetreten! Vorgang wiederholen?";

                                if (clsVariablen.isChipLogActivated)
                                {
                                    string logText = "Vom Chip wird fehlerhaft abgebucht-> ChipID: " + iChipstate.ToString() +
                                                    "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: "
                                                    + iChipValue.ToString() + " neuer Wert: " + iNewValue.ToString();
                                    WriteLog.WriteLogFileOM(logText);
                                }

                                KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                            }
                            else
                            {
                                bool isGelesen = false;
                                // After a successful write, keeps calling ReadValue until it
                                // returns RETURNOK. Each failed read asks the user to put the chip
                                // back; Cancel or closing the box ends the loop with isGelesen
                                // false.
                                while (true)
                                {
                                    if (clsVariablen.m_ChipKaufmann.ReadValue() == EKaufmannLeserReturnOk.RETURNOK)
                                    {
                                        isGelesen = true;
                                        break;
                                    }

                                    var res = new frmShowMessageBox("Datenträger Lesefehler! Bitte Datenträger nochmals auflegen und drücken sie OK, um den Datenträger nochmals zu lesen", "Warnung", MessageBoxButtons.OKCancel).ShowDialog();

                                    if (res != DialogResult.OK)
                                        break;

                                    if (clsVariablen.isChipLogActivated)
                                    {
                                        string logText = "Chip lesen nicht OK! Nochmal lesen ->thispoint<- Fehler beim Lesen -> ChipID: " + iChipstate.ToString() +
                                                        "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: "
                                                        + iChipValue.ToString() + " neuer Wert: " + iNewValue.ToString();
                                        WriteLog.WriteLogFileOM(logText);
                                    }
                                }

                                if (isGelesen)
                                {
                                    // Success is confirmed only when ChipValueRow after the read
                                    // equals the expected value. A mismatch message shows
                                    // ChipValue instead.
                                    if (iNewValue == clsVariablen.m_ChipKaufmann.ChipValueRow)
                                    {
                                        lblGastname.Text = "Wert wurde erfolgreich verändert!";
                                        if (clsVariablen.isChipLogActivated)
                                        {
                                            string logText = "Vom Chip wurde korrekt abgebucht-> ChipID: " + iChipstate.ToString() +
                                                                "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: "
                                                                + iChipValue.ToString() + " neuer Wert: " + iNewValue.ToString();
                                            WriteLog.WriteLogFileOM(logText);
                                        }
                                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                                    }
                                    else
                                    {
                                        zeile = "Der aktuelle Wert auf dem Chip " + clsVariablen.m_ChipKaufmann.ChipValue.ToString() + " stimmt nicht mit dem neuen Wert überein. Vorgang wiederholen?";
                                        KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                                    }
                                }
                                else
                                {
                                    // If the write succeeded but could not be read back, the user
                                    // is told to cancel, because repeating could debit the chip
                                    // twice.
                                    zeile = "Brechen sie den Vorgang mit Abbrechen ab, wenn sie wiederholen drücken kann es sein, dass die Wertkarte doppelt abgebucht wird!";
                                    KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);

                                    if (clsVariablen.isChipLogActivated)
                                    {
                                        string logText = "Chip nochmal lesen nicht OK! Fehler beim Lesen -> ChipID: " + iChipstate.ToString() +
                                                        "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: "
                                                        + iChipValue.ToString() + " neuer Wert: " + iNewValue.ToString() + " " + zeile;
                                        WriteLog.WriteLogFileOM(logText);
                                    }
                                }

                            }

                        }
                        else
                        {
                            zeile = "Ein Fehler ist aufgetreten: Wollen sie den Vorgang wiederholen?";
                            KassePelrivexFilePCOM.WriteKasseFile("C", zeile, _MKD.WS);
                        }

                        break;
                    }
            }
        }

        private void DisablePollingModeChipLeser()
        {
            // isChipStatusSent is reset even when polling is off, before the polling check.
            isChipStatusSent = false;
            // Only the "M", "E" and "Z" readers have a polling timer to stop; all three do the
            // same work.
            if (_MKD.KasseDaten.ChipPolling)
            {
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "M":
                        {
                            tgChipleser.Interval = 100;
                            tgChipleser.Enabled = false;
                            tgChipleser.Stop();
                            lblChip.Text = string.Empty;
                            // Stops the 100 ms polling timer, clears the chip label, sets
                            // isChipButtonPressed and disables btnZwBon. SetPollingModeChipLeser
                            // does not undo the last two.
                            isChipButtonPressed = true;
                            isChipStatusSent = false;
                            btnZwBon.Enabled = false;
                            break;
                        }
                    case "G":
                        {
                            break;
                        }
                    case "B":
                        {
                            break;
                        }
                    case "C":
                        {
                            break;
                        }
                    case "P":
                        {
                            break;
                        }
                    case "E":
                        {
                            tgChipleser.Interval = 100;
                            tgChipleser.Enabled = false;
                            tgChipleser.Stop();
                            lblChip.Text = string.Empty;
                            isChipButtonPressed = true;
                            isChipStatusSent = false;
                            btnZwBon.Enabled = false;
                            break;
                        }
                    case "Z":
                        {
                            tgChipleser.Interval = 100;
                            tgChipleser.Enabled = false;
                            tgChipleser.Stop();
                            lblChip.Text = string.Empty;
                            isChipButtonPressed = true;
                            isChipStatusSent = false;
                            btnZwBon.Enabled = false;
                            break;
                        }
                    case "S":
                        {
                            break;
                        }
                }
            }
        }

        private void SetPollingModeChipLeser()
        {
            // No polling starts while product info is active.
            if (isProduktInfoAktiv) return;

            if (_MKD.KasseDaten.ChipPolling)
            {
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "M":
                        {
                            // lockReadChip is released before the timer starts, so that the first
                            // tick is not blocked by a stale lock.
                            lockReadChip = false;
                            tgChipleser.Interval = 100;
                            // Polls every 100 ms. Start() and Enabled = true both start the timer,
                            // so setting both has no further effect.
                            tgChipleser.Start();
                            tgChipleser.Enabled = true;
                            lblChip.Text = string.Empty;
                            break;
                        }
                    case "G":
                        {
                            break;
                        }
                    case "B":
                        {
                            break;
                        }
                    case "C":
                        {
                            break;
                        }
                    case "P":
                        {
                            break;
                        }
                    case "E":
                        {
                            // Same start sequence as the "M" reader.
                            lockReadChip = false;
                            tgChipleser.Interval = 100;
                            tgChipleser.Start();
                            tgChipleser.Enabled = true;
                            lblChip.Text = string.Empty;
                            break;
                        }
                    case "Z":
                        {
                            // Same start sequence as the "M" and "E" readers.
                            lockReadChip = false;
                            tgChipleser.Interval = 100;
                            tgChipleser.Start();
                            tgChipleser.Enabled = true;
                            lblChip.Text = string.Empty;
                            break;
                        }
                    case "S":
                        {
                            break;
                        }
                }
            }
        }

        #endregion
    }
}
