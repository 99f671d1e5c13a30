/*
 * Handles the card-payment button and the chip-reader side of the booking form. Paying by card
 * opens a payment-selection dialog and, on confirmation, writes the chosen card to the register
 * file and closes the form. ChipAbbuchen reads a chip number, a sign and an amount from
 * _MKD.KasseDaten.Daten2 and sends the booking to the configured reader type. It reports the
 * result through KassePelrivexFilePCOM.WriteKasseFile, either as "OK" or as a "C" entry carrying a
 * retry question. SetPollingModeChipLeser and DisablePollingModeChipLeser start and stop the
 * tgChipleser timer for reader types M, E and Z, and share the lockReadChip, isChipButtonPressed
 * and isChipStatusSent flags with the rest of the form.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Oxisoft.SoftproProtocol;
using MouseKeyboardLibrary;
using System.Drawing.Printing;
using Stimulsoft.Report.Print;
using Stimulsoft.Report;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH :Form
    {
        #region Zahlungsarten
        
        /// <summary>
        /// Opens the payment dialog; on OK the form closes with isClosingOK set, otherwise the
        /// quantity entry is reset and the form stays open.
        /// </summary>
        private void btnKarte_Click(object sender, EventArgs e)
        {
            // Logs every busy flag that is set at the moment of the click, so the log shows what
            // else was running when card payment started.
            if (isBonierungAktiv)
                WriteLog.WriteLogFileOM("isBonierungAktiv=true");
            if (isStornoAktiv)
                WriteLog.WriteLogFileOM("isStornoAktiv=true");
            if (isUpDown)
                WriteLog.WriteLogFileOM("isUpDown=true");
            if (isPreiseRefreshAktiv)
                WriteLog.WriteLogFileOM("isPreisRefreshAktiv=true");
            if (isLoading)
                WriteLog.WriteLogFileOM("isLoading=true");
            if (lockReadChip)
                WriteLog.WriteLogFileOM("lockReadChip=true");
            if (isChipPolling)
                WriteLog.WriteLogFileOM("isChipPolling=true");

            try
            {
                // einsatz is passed to DboxZlDispH: 1 for a Fassungs table, 0 otherwise.
                int einsatz = 0;
                if (isFassungsTisch)
                    einsatz = 1;

                // tmTg is stopped while the modal dialog is open; the finally block restarts it
                // only when a leave-table timeout is configured.
                tmTg.Enabled = false;
                DboxZlDispH dbxZlDisp = new DboxZlDispH(_MKD, einsatz);
                dbxZlDisp.ShowDialog();

                // The outcome is read from the dialog's ClosingResult property rather than from
                // the return value of ShowDialog.
                DialogResult dlr = dbxZlDisp.ClosingResult;        // DialogResult from DboxZlDisp
                // Any result other than OK, including a cancel, goes to ResetMengenEingabe and
                // keeps the booking form open.
                if (dlr == DialogResult.OK)
                {
                    // Writes the selected card under the key PBTXTNR07 for this workstation,
                    // before the form is closed.
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR07", dbxZlDisp.selectedKarte, clsVariablen.Workstation);
                    clsVariablen.BonierSparteButton = null;
                    // isClosingOK is set before Close so that close handling can tell a confirmed
                    // payment apart from an ordinary close.
                    this.isClosingOK = true;
                    this.Close();
                }
                else
                    ResetMengenEingabe();
            }
            catch (Exception err)
            {
                // Errors are logged for the workstation and shown in a message box; the finally
                // block still runs afterwards.
                clsLogException logex = new clsLogException(err, clsVariablen.Workstation);
                MessageBox.Show(err.Message, "Bonierfenster");
            }
            finally
            {
                // Restarts tmTg when either timeout is active. Tischnachxminutenverlassen > 0 is
                // enough on its own. A manual-login timeout counts only when the lock is not
                // activated or has been deactivated, e.g. Manuellanmeldennachxminutenverlassen = 5
                // with SchlossAktiviert = true and SchlossDeactivated = false leaves the timer
                // off.
                if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 ||
                    (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated)))
                {
                    tmTg.Enabled = true;
                    // vglDateTime is reset to now so that the timeout is counted from the end of
                    // the payment dialog, not from before it.
                    this.vglDateTime = DateTime.Now;
                }

                // bNoPollingKey is cleared on every path, including after Close and after an
                // exception.
                clsVariablen.bNoPollingKey = false;
            }
        }

        #endregion
        #region private Events
        /// <summary>
        /// Selects the whole text of the clicked box so the next typed input replaces the old
        /// value.
        /// </summary>
        private void txtEditRetr_MouseClick(object sender, MouseEventArgs e)
        {
            ((TextBox)sender).SelectionStart = 0;
            ((TextBox)sender).Select(0, ((TextBox)sender).Text.Length);
        }
        /// <summary>
        /// Opens the price list as soon as the combo box is clicked.
        /// </summary>
        private void cboEditPreis_Click(object sender, EventArgs e)
        {
            cboEditPreis.DroppedDown = true;
        }
        /// <summary>
        /// Escape in the edit box behaves like the cancel button; the text box is passed on as the
        /// sender.
        /// </summary>
        private void txtEditRetr_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                btnEditAbbrechen_Click(sender, new EventArgs());
            }
        }
        private void cboEditPreis_SelectedIndexChanged(object sender, EventArgs e)
        {

        }
        /// <summary>
        /// Stops the keyboard hook, chip polling and the click-buffer timer whenever the form loses
        /// focus, so no chip reads or buffered clicks are processed while another window is active.
        /// </summary>
        private void DboxBonieren_Deactivate(object sender, EventArgs e)
        {
            this.keyboardhook.Stop();
            DisablePollingModeChipLeser();
            tmClickBuffer.Enabled = false;
        }
        #endregion
        #region Chipleser
        /// <summary>
        /// Looks up the chip record through GetKacd and wraps the first row in clsChipDetails. It
        /// returns null when no row is found or when the lookup throws, so callers must handle
        /// null.
        /// </summary>
        private clsChipDetails GetChipDetails(long chipnr)
        {
            try
            {
                DataTable dt = clsVariablen.BtrvAccess.GetKacd(chipnr, true);

                // Only the first row is used when several rows match.
                if (dt.Rows.Count > 0)
                {
                    DataRow dr = dt.Rows[0];

                    return new clsChipDetails(dr);
                }
                else
                    return null;
            }
            catch (Exception err)
            {
                // The exception is logged but not shown; the caller sees only the null result.
                clsLogException logex = new clsLogException(err, clsVariablen.Workstation);
                return null;
            }
        }
        /// <summary>
        /// Classifies a chip by its database record. It returns 1 when the chip is blocked
        /// (cdgesperrt "1"), has no record, or the lookup fails; 2 when cdabbuchen is "1", "2" or
        /// "3"; and 3 otherwise. For example, cdgesperrt "0" with cdabbuchen "2" returns 2.
        /// </summary>
        private int CheckChip(long chipnr)
        {
            try
            {
                DataTable dt = clsVariablen.BtrvAccess.GetKacd(chipnr, true);

                if (dt.Rows.Count > 0)
                {
                    DataRow dr = dt.Rows[0];
                    // The blocked check comes first, so a blocked chip returns 1 even if
                    // cdabbuchen is set.
                    if (dr["cdgesperrt"].ToString() == "1")
                        return 1;
                    else if (dr["cdabbuchen"].ToString() == "1" || dr["cdabbuchen"].ToString() == "2" ||
                        dr["cdabbuchen"].ToString() == "3")
                        return 2;
                    else
                        return 3;
                }
                else
                    return 1;
            }
            catch (Exception err)
            {
                // A failed lookup is logged, shown to the user and treated like a blocked or
                // unknown chip.
                clsLogException logex = new clsLogException(err, clsVariablen.Workstation);
                MessageBox.Show("Fehler beim Auslesen der Chipnummer");
                return 1;
            }
        }
        /// <summary>
        /// Chip abbuchen, je nach Chipleserkalss einen anderen Wert abbuchen
        /// </summary>
        public void ChipAbbuchen()
        {
            // Each reader branch fills msg only on failure and writes either "OK" or a "C" entry
            // with msg; the reader types G, B, C, P and S do nothing.
            string msg = string.Empty;
            switch (_MKD.KasseDaten.Chipleser.Trim())
            {
                case "M":   // MelletraChipLeser
                    {
                        // Daten2 is split into fields: field 0 is the chip number and field 2 the
                        // new value. uint.Parse throws if either field is not a valid unsigned
                        // number.
                        string[] arrFdaten = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);
                        uint chipnr = uint.Parse(arrFdaten[0].Trim());
                        // The booking goes ahead only if the reader confirms that the chip on it
                        // has the expected serial number.
                        if (clsVariablen.m_mprChipLeser.CheckSnr(chipnr))
                        {
                            uint neuewert = uint.Parse(arrFdaten[2].Trim());
                            // A true result from SetVend is handled as a failed write, and a true
                            // result from ReadVend as a failed read-back.
                            if (clsVariablen.m_mprChipLeser.SetVend(neuewert))
                            {
                                msg = "Beim Abbuchen ist ein Fehler aufgetreten! Vorgang wiederholen?";
                                KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                            }
                            else
                            {
                                if (clsVariablen.m_mprChipLeser.ReadVend())
                                {
                                    msg = "Beim Lesen der Wertkarte ist ein Fehler aufgetreten. Vorgang wiederholen?";
                                    KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                                }
                                else
                                {
                                    // Success is reported only when the value read back from the
                                    // chip equals the value that was written.
                                    if (neuewert == clsVariablen.m_mprChipLeser.UIntValue)
                                    {
                                        this.lblGastname.Text = "Wert wurde erfolgreich verändert!";
                                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                                    }
                                    else
                                    {
                                        msg = "Der aktuelle Wert auf dem Chip " + clsVariablen.m_mprChipLeser.StrValue + " stimmt nicht mit dem neuen Wert überein. Vorgang wiederholen?";
                                        KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                                    }
                                }
                            }
                        }
                        else
                        {
                            msg = "Ein Fehler ist aufgetreten: Wollen sie den Vorgang wiederholen?";
                            KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                        }
                        break;
                    }
                case "G":   // Gatkarte
                    {
                        break;
                    }
                case "B":   // Kartenbezahlung
                    {
                        break;
                    }
                case "C":   // Kartenchecker
                    {
                        break;
                    }
                case "P":   // DAtalogic Pepper
                    {
                        break;
                    }
                case "E":   // Evis Chipleser
                    {
                        // Same flow as the M reader, using m_ChipEvis and its Value property for
                        // the read-back comparison.
                        string[] arrFdaten = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);
                        uint chipnr = uint.Parse(arrFdaten[0].Trim());
                        if (clsVariablen.m_ChipEvis.CheckSnr(chipnr))
                        {
                            uint neuewert = uint.Parse(arrFdaten[2].Trim());
                            if (clsVariablen.m_ChipEvis.SetVend(neuewert))
                            {
                                msg = "Beim Abbuchen ist ein Fehler aufgetreten! Vorgang wiederholen?";
                                KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                            }
                            else
                            {
                                if (clsVariablen.m_ChipEvis.ReadVend())
                                {
                                    msg = "Beim Lesen der Wertkarte ist ein Fehler aufgetreten. Vorgang wiederholen?";
                                    KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                                }
                                else
                                {
                                    if (neuewert == clsVariablen.m_ChipEvis.Value)
                                    {
                                        this.lblGastname.Text = "Wert wurde erfolgreich verändert!";
                                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                                    }
                                    else
                                    {
                                        msg = "Der aktuelle Wert auf dem Chip " + clsVariablen.m_ChipEvis.StrValue + " stimmt nicht mit dem neuen Wert überein. Vorgang wiederholen?";
                                        KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                                    }
                                }
                            }
                        }
                        else
                        {
                            msg = "Ein Fehler ist aufgetreten: Wollen sie den Vorgang wiederholen?";
                            KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                        }
                        break;
                    }
                case "S":   // Quodeo Pos
                    {
                        break;
                    }

                // Sends the amount to the ACR terminal instead of writing to a chip. Field 2 is
                // divided by 100, e.g. "1250" becomes 12.50.
                case "F":   // Acr 89
                    {
                        string[] arrFdaten = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);
                        decimal dBetrag = decimal.Parse(arrFdaten[2].Trim());

                        decimal dp = dBetrag / new decimal(100);



                        // When informACR89QOT is null, nothing is sent and nothing is written to
                        // the register file.
                        if (clsVariablen.informACR89QOT != null)
                        {
                            this.lblChip.Text = "Betrag wird an das Terminal übergeben....";
                            // The lock timer is stopped while the terminal handles the booking.
                            if (_MKD.KasseDaten.SchlossAktiviert)
                            {
                                _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                            }
                            clsVariablen.informACR89QOT.Abbuchung(dp);

                            // frmInformACR is shown modally after Abbuchung is called, so
                            // ChipAbbuchen returns only after that window closes.
                            this._frmInform = new KassePelrivexBoniersystem.Forms.frmInformACR(_MKD, "A");
                            this._frmInform.ShowDialog();
                        }

                        break;
                    }
                // Adds or subtracts an amount on the chip. Field 0 is the chip id, field 1 the
                // sign and field 2 the amount.
                case "Z":   // Fujitsu Kaufmann RevolutionA
                    {
                        string[] arrFdaten = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);
                        int iChipId = int.Parse(arrFdaten[0].Trim());
                        if (clsVariablen.m_ChipKaufmann.CheckSnr(iChipId))
                        {
                            if (clsVariablen.isChipLogActivated) WriteLog.WriteLogFileOM("Vom Chip wird abgebucht: ChipID: " + iChipId.ToString());
                            // Only a "-" in field 1 means a debit; any other text books a credit.
                            bool iChip = false;  // PLUS 
                            if (arrFdaten[1].Trim() == "-")
                                iChip = false;
                            else
                                iChip = true;   // PLUS 

                            int iValue = int.Parse(arrFdaten[2].Trim());

                            // The expected value is computed from the balance read before the
                            // write, e.g. ChipValueRow 500 with "-" and 120 gives 380, and with
                            // "+" and 120 gives 620.
                            int newvalue = 0;
                            if (iChip) // PLUS 
                                newvalue = clsVariablen.m_ChipKaufmann.ChipValueRow + iValue; // + = Gutschrift
                            else
                                newvalue = clsVariablen.m_ChipKaufmann.ChipValueRow - iValue;
                            if (clsVariablen.isChipLogActivated)
                            {
                                string strlog = "Vom Chip wird fehlerhaft abgebucht-> ChipID: " + iChipId.ToString() + "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: " + iValue.ToString() + " neuer Wert: " + newvalue.ToString();
                                WriteLog.WriteLogFileOM(strlog);
                            }
                            // WriteValue receives the amount and the direction, not the new
                            // balance; any return code other than GSC_OK is reported as a failed
                            // booking.
                            if (clsVariablen.m_ChipKaufmann.WriteValue(iValue, iChip, clsVariablen.m_ChipKaufmann.ChipUid) != GENERIC_SMARTCARD_RC.GSC_OK)    // PLUS 
                            {
                                msg = "Beim Abbuchen ist ein Fehler aufgetreten! Vorgang wiederholen?";
                                if (clsVariablen.isChipLogActivated)
                                {
                                    string strlog = "Vom Chip wird fehlerhaft abgebucht-> ChipID: " + iChipId.ToString() + "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: " + iValue.ToString() + " neuer Wert: " + newvalue.ToString();
                                    WriteLog.WriteLogFileOM(strlog);
                                }
                                KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                            }
                            else
                            {
                                bool isGelesen = false;
                                // Reads back until a read succeeds or the user cancels; each
                                // failed read asks the user to place the chip again.
                                while (true)
                                {
                                    if (clsVariablen.m_ChipKaufmann.ReadValue() == GENERIC_SMARTCARD_RC.GSC_OK)
                                    {
                                        isGelesen = true;
                                        break;
                                    }
                                    else
                                    {
                                        frmShowMessageBox frmMb = new frmShowMessageBox("Datenträger Lesefehler! Bitte Datenträger nochmals auflegen und drücken sie OK, um den Datenträger nochmals zu lesen", "Warnung", MessageBoxButtons.OKCancel);
                                        if (frmMb.ShowDialog() == DialogResult.OK)
                                        {
                                            if (clsVariablen.isChipLogActivated)
                                            {
                                                string strlog = "Chip lesen nicht OK! Nochmal lesen ->thispoint<- Fehler beim Lesen -> ChipID: " + iChipId.ToString() + "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: " + iValue.ToString() + " neuer Wert: " + newvalue.ToString();
                                                WriteLog.WriteLogFileOM(strlog);
                                            }
                                        }
                                        else
                                        {
                                            // On cancel, the register receives a warning that
                                            // repeating the booking may debit the card twice, and
                                            // isGelesen stays false, so neither OK nor a value
                                            // check follows.
                                            msg = "Brechen sie den Vorgang mit Abbrechen ab, wenn sie wiederholen drücken kann es sein, dass die Wertkarte doppelt abgebucht wird!";
                                            KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                                            if (clsVariablen.isChipLogActivated)
                                            {
                                                string strlog = "Chip nochmal lesen nicht OK! Fehler beim Lesen -> ChipID: " + iChipId.ToString() + "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: " + iValue.ToString() + " neuer Wert: " + newvalue.ToString() + " " + msg;
                                                WriteLog.WriteLogFileOM(strlog);
                                            }
                                            break;
                                        }
                                    }
                                }
                                if (isGelesen)
                                {
                                    // ReadValue refreshes ChipValueRow, so this compares the
                                    // balance read back with the expected balance computed before
                                    // the write.
                                    if (newvalue == clsVariablen.m_ChipKaufmann.ChipValueRow)
                                    {
                                        this.lblGastname.Text = "Wert wurde erfolgreich verändert!";
                                        if (clsVariablen.isChipLogActivated)
                                        {
                                            string strlog = "Vom Chip wurde korrekt abgebucht-> ChipID: " + iChipId.ToString() + "ChipID: " + clsVariablen.m_ChipKaufmann.ChipUid.ToString() + " abgebuchter Wert: " + iValue.ToString() + " neuer Wert: " + newvalue.ToString();
                                            WriteLog.WriteLogFileOM(strlog);
                                        }
                                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                                    }
                                    else
                                    {
                                        // The mismatch message shows ChipValue, not the
                                        // ChipValueRow value that was compared.
                                        msg = "Der aktuelle Wert auf dem Chip " + clsVariablen.m_ChipKaufmann.ChipValue.ToString() + " stimmt nicht mit dem neuen Wert überein. Vorgang wiederholen?";
                                        KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                                    }
                                }
                            }
                        }
                        else
                        {
                            // A serial-number mismatch is reported as a generic error with a retry
                            // question.
                            msg = "Ein Fehler ist aufgetreten: Wollen sie den Vorgang wiederholen?";
                            KassePelrivexFilePCOM.WriteKasseFile("C", msg, _MKD.WS);
                        }
                        break;
                    }
            }
        }
		/// <summary>
		/// Beendet das Polling des ChipLesers: die TImer, die den Chip abfragen und das Wertanzeigefenster
        /// auf dem Display löschen.
		/// </summary>
		private void DisablePollingModeChipLeser()
		{
			// isChipStatusSent is cleared even when polling is off, so the P status message can be
			// sent again when polling stops.
			isChipStatusSent=false; //Nachricht P wird noch benötigt, um das Polling des ChipLesers zu stoppen
				// Only the reader types M, E and Z have a polling timer to stop; for the other
				// types and when ChipPolling is off, nothing else changes.
				if (this._MKD.KasseDaten.ChipPolling)
				{
					switch (this._MKD.KasseDaten.Chipleser.Trim())
					{
						case "M":   // MelletraChipLeser
						{
							this.tgChipleser.Interval=100;
							this.tgChipleser.Enabled=false;
							this.tgChipleser.Stop();
							this.lblChip.Text=string.Empty;
                            // isChipButtonPressed is set and btnZwBon is disabled when polling
                            // stops; SetPollingModeChipLeser does not undo either of these.
                            this.isChipButtonPressed = true;
                            this.isChipStatusSent = false;
                            btnZwBon.Enabled = false;	// animation Button
						    break;
						}
						case "G":   // Gatkarte
						{
						    break;
						}
						case "B":   // Kartenbezahlung
						{
						    break;
						}
						case "C":   // Kartenchecker
						{
						    break;
						}
						case "P":   // DAtalogic Pepper
						{
						    break;
						}
					    case "E":   // Evis Chipleser
					    {
							// Same stop sequence as for the M reader.
							this.tgChipleser.Interval=100;
							this.tgChipleser.Enabled=false;
							this.tgChipleser.Stop();
							this.lblChip.Text=string.Empty;
                            this.isChipButtonPressed = true;
                            this.isChipStatusSent = false;
                            btnZwBon.Enabled = false;	// animation Button
						    break;
					    }
					    case "Z":   // Fujitsu Kaufmann RevolutionA
					    {
							// Same stop sequence as for the M reader.
							this.tgChipleser.Interval=100;
							this.tgChipleser.Enabled=false;
							this.tgChipleser.Stop();
							this.lblChip.Text=string.Empty;
                            this.isChipButtonPressed = true;
                            this.isChipStatusSent = false;
                            btnZwBon.Enabled = false;	// animation Button
						    break;
					    }
						case "S":   // Quodeo Pos
						{
						    break;
						}
					}
				}
		}
		/// <summary>
		/// Aktiviere das Polling des ChipLesers
		/// </summary>
		private void SetPollingModeChipLeser()
		{
		    // KEIN Polling in Artikelinfo
		    if (this.isProduktInfoAktiv) return;
		    
		    // Polling starts only when it is enabled in the register data and the reader type is
		    // M, E or Z.
		    if (this._MKD.KasseDaten.ChipPolling)
			{
				
					switch (this._MKD.KasseDaten.Chipleser.Trim())
					{
						case "M":   // MelletraChipLeser
						{
                            // lockReadChip is cleared before the timer starts so that the first
                            // tick can read the chip.
                            this.lockReadChip = false;
                            // The interval is set before Start so that the first tick uses the 100
                            // interval.
                            this.tgChipleser.Interval = 100;
							this.tgChipleser.Start();
							this.tgChipleser.Enabled=true;
							this.lblChip.Text=string.Empty;
						    break;
						}
						case "G":   // Gatkarte
						{
						    break;
						}
						case "B":   // Kartenbezahlung
						{
						    break;
						}
						case "C":   // Kartenchecker
						{
						    break;
						}
						case "P":   // DAtalogic Pepper
						{
						    break;
						}
					    case "E":   // Evis Chipleser
					    {
                            // Same start sequence as for the M reader.
                            this.lockReadChip = false;
                            this.tgChipleser.Interval = 100;
							this.tgChipleser.Start();
							this.tgChipleser.Enabled=true;
							this.lblChip.Text=string.Empty;
						    break;
					    }
					    case "Z":   // Fujitsu Kaufmann Revolution A
					    {
					        // Same start sequence as for the M reader.
					        this.lockReadChip = false;
                            this.tgChipleser.Interval = 100;
							this.tgChipleser.Start();
							this.tgChipleser.Enabled=true;
							this.lblChip.Text=string.Empty;
						    break;
					    }
						case "S":   // Quodeo Pos
						{
						    break;
						}
					}
			}
		}
        
        #endregion
    }
}
