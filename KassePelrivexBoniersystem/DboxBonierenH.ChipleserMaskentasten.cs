/*
 * Polls the configured chip reader on a timer and decides whether the interim-bill button btnZwBon
 * may be used, by comparing the table total shown in lblSuTisch with the chip's credit. The credit
 * comes either from the stored chip details or from the reader. The tick handler reports each new
 * chip state to the till through a CHIPSTATUS write and hands the credit comparison to
 * CheckChipValueTooSmall. Both share the form fields vglchipbenutzer, chipValue, isChipStatusSent,
 * isChipButtonDisabledValueTooSmall and lockReadChip, which carry a chip's state from one tick to
 * the next. The rest of the file handles the article search panel, built on a parameterised query
 * with an added-article command, plus course selection through DboxGaengeH, an on-screen keypad
 * and panel toggles.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Data;
using PelrivexKasseElPayInterface;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH : Form
    {
        /// <summary>
        /// Runs on every tick of tgChipleser, and each branch per reader type follows the same
        /// path. A missing chip resets the display and sends a cleared status. A new chip is read
        /// once and remembered in vglchipbenutzer, and its status is written. The same chip seen
        /// again on later ticks only has its credit checked again.
        /// </summary>
        private void tgChipleser_Tick(object sender, EventArgs e)
        {
            // Skips the whole tick while booking, storno, up/down or price refresh is running,
            // while the form is loading, or while an earlier tick still holds lockReadChip.
            if (!(isBonierungAktiv || isStornoAktiv || isUpDown || isPreiseRefreshAktiv) && !isLoading && !lockReadChip)
            {
                // Held for the rest of the tick so a tick raised during Application.DoEvents or a
                // modal message box does not run the reader logic twice; the finally block
                // releases it on every exit, including the early returns inside the try.
                lockReadChip = true;

                double tisumme = 0;
                try
                {
                    // Parsed with the current culture; if the label text cannot be parsed the
                    // total becomes 0, so any non-negative credit then counts as sufficient.
                    tisumme = double.Parse(lblSuTisch.Text);
                }
                catch
                {
                    tisumme = 0.0d;
                }try
                {
                // With ChipPolling switched off the tick does nothing except release the lock.
                if (_MKD.KasseDaten.ChipPolling)
                {
                    // The trimmed single-letter reader code picks the branch; "S" and "P" do
                    // nothing, and an unlisted code matches no case.
                    switch (_MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "M":
                            // The presence result is kept in the chipPres field, so the later
                            // checks in this branch, and other code of the form, see this tick's
                            // result.
                            chipPres = clsVariablen.m_mprChipLeser.DoPoll();

                            clsChipDetails cd = null;

                            if (chipPres)
                            {
                                // A locked chip that is still on the reader keeps the locked
                                // message and ends the tick here; the lock flag is cleared only
                                // once the chip is gone.
                                if (isChipLocked) // gesperrter chip 
                                {
                                    lblChip.Text = "CHIP GESPERRT";
                                    return;
                                }
                            }

                            if (chipPres == false)
                            {
                                isChipLocked = false;
                            }

                            // Idle state: no chip, button already disabled and no low-credit
                            // state, so only the ready text is shown and nothing is written.
                            if (!chipPres && btnZwBon.Enabled == false && !isChipButtonDisabledValueTooSmall)
                            {
                                isChipButtonDisabledValueTooSmall = false;
                                vglchipbenutzer = 0;
                                lblChip.Text = string.Empty;
                                lblGastname.Text = string.Empty;
                                lblGastKurz.Text = string.Empty;
                                lblChip.Text = "CHIP-Leser bereit";
                                return;
                            }
                            // The normal path; when a chip was rejected for low credit, only its
                            // removal is handled in the else branch below.
                            if (isChipButtonDisabledValueTooSmall == false)
                            {
                                // A present chip with a disabled button has not been evaluated
                                // yet, so its data is read now.
                                if (chipPres && btnZwBon.Enabled == false)
                                {
                                    // A true result from ReadVend is handled as a read error: a
                                    // message box is shown and the button stays disabled.
                                    if (clsVariablen.m_mprChipLeser.ReadVend())
                                    {
                                        ShowChipMessageBox("Ein Fehler ist aufgetreten: ");
                                        btnZwBon.Enabled = false;
                                    }
                                    else
                                    {
                                        //Nur wenn Karte noch nicht ausgewertet, allle welche dazwischen aufgelaufen sind ignorieren
                                        btnZwBon.Enabled = chipPres;
                                        // The same user number as the last evaluated chip means
                                        // this chip was already handled, so nothing is read again;
                                        // long.Parse throws on a non-numeric number, and the outer
                                        // catch then logs it and shows a message.
                                        if (vglchipbenutzer == long.Parse(clsVariablen.m_mprChipLeser.UserNbr))
                                        {
                                            return;
                                        }
                                        vglchipbenutzer = long.Parse(clsVariablen.m_mprChipLeser.UserNbr);

                                        // Stored details decide where the credit comes from;
                                        // without details the reader's own value is used.
                                        cd = GetChipDetails(vglchipbenutzer);

                                        string saldo = string.Empty;

                                        if (cd != null)
                                        {
                                            // For internally booked chips the stored balance wins,
                                            // and it is also written into the reader object's
                                            // Value, with Maxvalue set to 999999999, before the
                                            // reader's transfer string is built below.
                                            if (cd.AbbuchenIntern)
                                            {
                                                saldo = cd.FormatedSaldo;
                                                chipValue = cd.Saldo;
                                                clsVariablen.m_mprChipLeser.Value = cd.USaldo;
                                                clsVariablen.m_mprChipLeser.Maxvalue = 999999999;
                                            }
                                            else
                                            {
                                                saldo = clsVariablen.m_mprChipLeser.StrValue;
                                                chipValue = clsVariablen.m_mprChipLeser.DblValue;
                                            }
                                        }
                                        else
                                        {
                                            saldo = clsVariablen.m_mprChipLeser.StrValue;
                                            chipValue = clsVariablen.m_mprChipLeser.DblValue;
                                        }

                                        isChipPolling = true;
                                        // CHIPSTATUS is written only once per chip presentation;
                                        // the flag is reset when the chip is removed.
                                        if (isChipStatusSent == false)
                                        {
                                            KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_mprChipLeser.GetUebergabeString(),
                                                                               _MKD.WS);
                                            isChipStatusSent = true;
                                        }

                                        lblGastKurz.Text = "ChipBenutzer: " + clsVariablen.m_mprChipLeser.UserNbr;
                                        // Shows the reader's price list and the balance text
                                        // chosen above, either the formatted stored balance or the
                                        // reader's string value.
                                        lblGastname.Text = "Details: Preis" + clsVariablen.m_mprChipLeser.PriceList + " Guthaben: " + saldo;
                                    }
                                }
                                else if (chipPres == false && btnZwBon.Enabled)
                                {

                                    // The chip was taken away while the button was enabled: the
                                    // reader values are cleared, the now empty status is written
                                    // and every chip flag goes back to its start state, so the
                                    // next chip is treated as new.
                                    vglchipbenutzer = 0;
                                    isChipPolling = true;
                                    clsVariablen.m_mprChipLeser.SetValuesToNull();

                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_mprChipLeser.GetUebergabeString(), _MKD.WS);
                                    btnZwBon.Enabled = chipPres;
                                    lblChip.Text = string.Empty;
                                    lblGastname.Text = string.Empty;
                                    lblGastKurz.Text = string.Empty;
                                    isChipButtonDisabledValueTooSmall = false;
                                    isChipLocked = false;
                                    isChipStatusSent = false;
                                }
                            }
                            else
                            {

                                // In the low-credit state only removal is acted on; a chip left on
                                // the reader keeps the button disabled until the check below
                                // changes it.
                                if (chipPres == false)
                                {
                                    vglchipbenutzer = 0;
                                    isChipPolling = true;
                                    clsVariablen.m_mprChipLeser.SetValuesToNull();

                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_mprChipLeser.GetUebergabeString(), _MKD.WS);
                                    cd = null;
                                    btnZwBon.Enabled = chipPres;
                                    lblChip.Text = string.Empty;
                                    lblGastname.Text = string.Empty;
                                    lblGastKurz.Text = string.Empty;
                                    isChipButtonDisabledValueTooSmall = false;
                                    isChipLocked = false;
                                    isChipStatusSent = false;
                                }
                            }
                            // Runs on every tick with a chip present, including the tick that
                            // first read it. It checks the remembered user again so a change in
                            // table total or balance shows at once.
                            if (chipPres)
                            {
                                // Only results 2 and 3 change the button and label; any other
                                // result leaves them as they are.
                                int b = CheckChip(vglchipbenutzer);
				                 // Details are fetched again each tick so an internal balance that
				                 // changed in the meantime is used for the comparison.
				                 cd = GetChipDetails(vglchipbenutzer);
                                if(cd != null){
                                    if(cd.AbbuchenIntern)
                                        chipValue = cd.Saldo;
                                }
                                // Only a total strictly above the credit disables the button: with
                                // a total of 12.50 and a credit of 10.00 the button is disabled
                                // and the low-credit flag set, while 10.00 against 10.00 counts as
                                // sufficient.
                                if (b == 2)
                                {
                                    if (tisumme > chipValue)
                                    {
                                        isChipButtonDisabledValueTooSmall = true;
                                        btnZwBon.Enabled = false;
                                        lblChip.Text = "Guthaben zu gering";
                                    }
                                    else
                                    {
                                        isChipButtonDisabledValueTooSmall = false;
                                        btnZwBon.Enabled = true;
                                        lblChip.Text = "Guthaben ausreichend";
                                    }
                                }
                                else if (b == 3)
                                {
                                    // Result 3 enables the button without comparing the credit.
                                    isChipButtonDisabledValueTooSmall = false;
                                    btnZwBon.Enabled = true;
                                    lblChip.Text = "Karte gültig";

                                }
                            }
                            break;


                        case "E":
                            #region EVIS


                            // Reader "E" follows the same idea, but the first read, the remembered
                            // user and the status write are split into separate steps, and the
                            // credit check goes through CheckChipValueTooSmall.
                            chipPres = clsVariablen.m_ChipEvis.DoPoll();

                            clsChipDetails chipdetails = null;

                            // Without a chip the full reset with a status write happens only if
                            // the previous chip had been accepted or rejected for low credit. The
                            // idle reset after it runs on every tick without a chip.
                            if (chipPres == false)
                            {
                                if (btnZwBon.Enabled || isChipButtonDisabledValueTooSmall)
                                {
                                    vglchipbenutzer = 0;
                                    isChipPolling = true;
                                    clsVariablen.m_ChipEvis.SetValuesToNull();
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipEvis.GetUebergabeString(), _MKD.WS);
                                    btnZwBon.Enabled = chipPres;
                                    lblChip.Text = string.Empty;
                                    lblGastname.Text = string.Empty;
                                    lblGastKurz.Text = string.Empty;
                                    isChipButtonDisabledValueTooSmall = false;
                                    isChipLocked = false;
                                    isChipStatusSent = false;
                                }
                                chipdetails = null;
                                isChipButtonDisabledValueTooSmall = false;
                                isChipLocked = false;
                                vglchipbenutzer = 0;
                                lblChip.Text = string.Empty;
                                lblGastname.Text = string.Empty;
                                lblGastKurz.Text = string.Empty;
                                vglChipChecking = 0;
                                lockReadChip = false;
                                lblChip.Text = "CHIP-Leser bereit";
                            }
                            if (chipPres)
                            {
                                //Abfrage, ob ein gültiger Chip existiert, vor jeder Karte

                                chipdetails = GetChipDetails(clsVariablen.m_ChipEvis.BenutzerNr);

                                // The chip data is read only while the chip is neither accepted
                                // nor in the low-credit state; otherwise chipValue keeps the value
                                // from an earlier tick.
                                if (!btnZwBon.Enabled && !isChipButtonDisabledValueTooSmall)
                                {
                                    // A true result is a read error; the tick ends with the button
                                    // disabled, and because vglchipbenutzer is unchanged, the next
                                    // tick tries the read again.
                                    if (clsVariablen.m_ChipEvis.ReadVend())
                                    {
                                        ShowChipMessageBox("Ein Fehler ist aufgetreten: " + clsVariablen.m_ChipEvis.ErrorStatus);
                                        btnZwBon.Enabled = false;
                                        return;
                                    }

                                    // Looked up again after ReadVend, with whatever BenutzerNr
                                    // holds once the read is done.
                                    chipdetails = GetChipDetails(clsVariablen.m_ChipEvis.BenutzerNr);

                                    if (chipdetails != null)
                                    {
                                        // The reader value is replaced by the stored balance only
                                        // when the details allow booking and internal booking
                                        // together; Maxvalue is set before Value here.
                                        if (chipdetails.Abbuchen && chipdetails.AbbuchenIntern)
                                        {
                                            chipValue = chipdetails.Saldo;
                                            clsVariablen.m_ChipEvis.Maxvalue = 999999999U;
                                            clsVariablen.m_ChipEvis.Value = chipdetails.USaldo;

                                        }
                                        else { chipValue = clsVariablen.m_ChipEvis.DblValue; }

                                    }
                                    else
                                    {
                                        chipValue = clsVariablen.m_ChipEvis.DblValue;
                                    }
                                }

                                // A chip already evaluated for this user only has its credit
                                // checked again, and the lock is released at once.
                                if (vglchipbenutzer == clsVariablen.m_ChipEvis.BenutzerNr)
                                {
                                    CheckChipValueTooSmall(tisumme, chipValue, vglChipChecking, chipdetails);
                                    lockReadChip = false;
                                    return;
                                }
                                vglchipbenutzer = clsVariablen.m_ChipEvis.BenutzerNr;
                                isChipPolling = true;
                                // First evaluation of this chip presentation; the tick ends after
                                // it, so the credit check is not run on this tick.
                                if (isChipStatusSent == false)
                                {
                                    isChipStatusSent = true;
                                     // Setting isBonierungAktiv makes the guard at the top of the
                                     // tick skip every later tick until other code clears the
                                     // flag.
                                     isBonierungAktiv = true;
                                    // Result 1 is shown as a missing or locked chip. The timer is
                                    // stopped and isChipTimerStopped records that, the chip state
                                    // is reset and the status is still written.
                                    if (CheckChip(clsVariablen.m_ChipEvis.BenutzerNr) == 1)
                                    {
                                        isChipTimerStopped = true;
                                        tgChipleser.Stop();
                                        btnZwBon.Enabled = false;
                                        isChipButtonDisabledValueTooSmall = false;
                                        isChipLocked = false;
                                        vglchipbenutzer = 0;
                                        lockReadChip = false;
                                        lblChip.Text = "Chip nicht vorhanden oder gesperrt";
                                        lblGastname.Text = string.Empty;
                                        lblGastKurz.Text = string.Empty;
                                        // Pending window messages are processed so the rejection
                                        // text is painted before the status write.
                                        Application.DoEvents();

                                         KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipEvis.GetUebergabeString(), _MKD.WS);

                                        return;
                                    }

                                    // For an accepted chip the status is written before the labels
                                    // are filled.
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipEvis.GetUebergabeString(), _MKD.WS);

                                    // The stored name is added after the user number only when
                                    // details exist.
                                    lblGastKurz.Text = "ChipBenutzer: " + clsVariablen.m_ChipEvis.BenutzerNr + " " + (chipdetails != null ? chipdetails.Name : string.Empty);
                                    
                                    string saldo = string.Empty;
                                    if (chipdetails != null)
                                    {
                                        if (chipdetails.AbbuchenIntern)
                                        {
                                            saldo = chipdetails.FormatedSaldo;
                                            chipValue = chipdetails.Saldo;
                                        }
                                        else
                                        {
                                            saldo = clsVariablen.m_ChipEvis.StrValue;
                                            chipValue = clsVariablen.m_ChipEvis.DblValue;
                                        }
                                    }
                                    else
                                    {
                                        saldo = clsVariablen.m_ChipEvis.StrValue;
                                        chipValue = clsVariablen.m_ChipEvis.DblValue;
                                    }
                                    
                                    
                                    // The price category and balance appear only for chips whose
                                    // details allow booking or internal booking; for any other
                                    // chip the line stays empty.
                                    if(chipdetails != null && (chipdetails.Abbuchen || chipdetails.AbbuchenIntern))
                                        lblGastname.Text = "Details: Preis" + clsVariablen.m_ChipEvis.PreisKat + " Guthaben: " + saldo;
                                    else
                                        lblGastname.Text = "";

                                    return;
                                }

                                // Reached when the status has already been sent but the reader
                                // reports a different user from the remembered one; only the
                                // credit is checked.
                                CheckChipValueTooSmall(tisumme, chipValue, vglChipChecking, chipdetails);
                            }
                            break;
                        #endregion EVIS
                        // The "S" and "P" reader codes have no handling and end the tick without
                        // changes.
                        case "S":
                            #region Schmieding

                            break;
                        #endregion Schmieding

                        case "P":
                            #region Pepper
                            #endregion Pepper
                            break;

                        case "Z":
                            #region Kaufmann


                            // Only the mrOk result counts as a present chip; every other poll
                            // result, error results included, is treated as no chip.
                            if (clsVariablen.m_ChipKaufmann.Poll() == IKaufmannActiveXLeser.Mr1ErrorResults.mrOk)
                            {
                                    chipPres = true;
                            }
                            else
                            {
                                chipPres = false;
                            }
                            // Reset on every tick, so details are only present when this tick
                            // looked them up.
                            chipdetails = null;
                            // Same removal handling as reader "E", with InitChipValues clearing
                            // the reader's values before the cleared status is written.
                            if (chipPres == false)
                            {
                                if (btnZwBon.Enabled || isChipButtonDisabledValueTooSmall)
                                {
                                    vglchipbenutzer = 0;
                                    isChipPolling = true;
                                    clsVariablen.m_ChipKaufmann.InitChipValues();
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);
                                    btnZwBon.Enabled = chipPres;
                                    lblChip.Text = string.Empty;
                                    lblGastname.Text = string.Empty;
                                    lblGastKurz.Text = string.Empty;
                                    isChipButtonDisabledValueTooSmall = false;
                                    isChipLocked = false;
                                    isChipStatusSent = false;
                                }
                                isChipButtonDisabledValueTooSmall = false;
                                isChipLocked = false;
                                vglchipbenutzer = 0;
                                chipdetails = null;
                                lblChip.Text = string.Empty;
                                lblGastname.Text = string.Empty;
                                lblGastKurz.Text = string.Empty;
                                vglChipChecking = 0;
                                lockReadChip = false;
                                lblChip.Text = "CHIP-Leser bereit";
                            }
                            if (chipPres)
                            {
                                //Abfrage, ob ein gültiger Chip existiert, vor jeder Karte

                                if (!btnZwBon.Enabled && !isChipButtonDisabledValueTooSmall)
                                {
                                    // Any non-zero result from ReadChipInfo is a read error and
                                    // ends the tick with the button disabled.
                                    if (clsVariablen.m_ChipKaufmann.ReadChipInfo() != 0)
                                    {
                                        ShowChipMessageBox("Ein Fehler ist aufgetreten: " + clsVariablen.m_ChipKaufmann.ErrorText);
                                        btnZwBon.Enabled = false;
                                        return;
                                    }


                                    chipdetails = GetChipDetails(clsVariablen.m_ChipKaufmann.UserNumber);

                                    if (chipdetails != null)
                                    {
                                        if (chipdetails.Abbuchen && chipdetails.AbbuchenIntern)
                                        {
                                            chipValue = chipdetails.Saldo;
                                            // For internal booking the stored balance replaces the
                                            // reader value, using the ISaldo form of the balance
                                            // for ChipValueRow.
                                            clsVariablen.m_ChipKaufmann.ChipValueRow = chipdetails.ISaldo;

                                        }
                                        else { chipValue = clsVariablen.m_ChipKaufmann.ChipValue; }

                                    }
                                    else
                                    {
                                        chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                    }
                                }

                                // Details are fetched again here because the reset above leaves
                                // them null unless the first read ran on this tick.
                                if (vglchipbenutzer == clsVariablen.m_ChipKaufmann.UserNumber)
                                {
                                    chipdetails = GetChipDetails(clsVariablen.m_ChipKaufmann.UserNumber);
                                    
                                    CheckChipValueTooSmall(tisumme, chipValue, vglChipChecking, chipdetails);
                                    lockReadChip = false;
                                    return;
                                }
                                vglchipbenutzer = clsVariablen.m_ChipKaufmann.UserNumber;
                                isChipPolling = true;
                                if (isChipStatusSent == false)
                                {
                                    isChipStatusSent = true;
                                    isBonierungAktiv = true;
                                    // Result 1 leads to the same rejection handling as reader "E":
                                    // timer stopped, state reset, message shown and status
                                    // written.
                                    if (CheckChip(clsVariablen.m_ChipKaufmann.UserNumber) == 1)
                                    {
                                        isChipTimerStopped = true;
                                        tgChipleser.Stop();
                                        btnZwBon.Enabled = false;
                                        isChipButtonDisabledValueTooSmall = false;
                                        isChipLocked = false;
                                        vglchipbenutzer = 0;
                                        lockReadChip = false;
                                        lblChip.Text = "Chip nicht vorhanden oder gesperrt";
                                        lblGastname.Text = string.Empty;
                                        lblGastKurz.Text = string.Empty;
                                        Application.DoEvents();

                                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);

                                        return;
                                    }

                                    // The details here are only non-null when the first read ran
                                    // on this tick; otherwise the balance text and chipValue come
                                    // from the reader's ChipValue.
                                    string saldo = string.Empty;
                                    if (chipdetails != null)
                                    {
                                        if (chipdetails.AbbuchenIntern)
                                        {
                                            saldo = chipdetails.FormatedSaldo;
                                            chipValue = chipdetails.Saldo;
                                        }
                                        else
                                        {
                                            // The reader value is converted with the default
                                            // ToString, so its text depends on the current culture
                                            // and is not formatted like FormatedSaldo.
                                            saldo = clsVariablen.m_ChipKaufmann.ChipValue.ToString();
                                            chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                        }
                                    }
                                    else
                                    {
                                        saldo = clsVariablen.m_ChipKaufmann.ChipValue.ToString();
                                        chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                    }



                                    // Unlike reader "E", the status is written only after the
                                    // credit source has been chosen.
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);

                                    // In UID-only mode the labels show the stored name and user
                                    // number instead of price list and balance; without details
                                    // only the user number is shown.
                                    if (!clsVariablen.ChipNurUidlesen)
                                    {
                                        lblGastKurz.Text = "ChipBenutzer: " + clsVariablen.m_ChipKaufmann.UserNumber;
                                        lblGastname.Text = "Details: Preis" + clsVariablen.m_ChipKaufmann.PriceList + " Guthaben: " + saldo;
                                    }
                                    else
                                    {
                                        if (chipdetails != null)
                                        {
                                            lblGastKurz.Text = chipdetails.Name;
                                            lblGastname.Text = "ChipBenutzer: " + clsVariablen.m_ChipKaufmann.UserNumber;
                                        }
                                        else
                                        {
                                            lblGastKurz.Text = "ChipBenutzer: " + clsVariablen.m_ChipKaufmann.UserNumber;
                                        }
                                    }
                                }
                                else
                                {
                                    // A different user while the status is already marked as sent
                                    // only gets the credit check.
                                    CheckChipValueTooSmall(tisumme, chipValue, vglChipChecking, chipdetails);
                                }
                            }
                            #endregion Kaufmann
                            break;
                    }


                }
                }
                catch (Exception ex)
                {
                    // The exception is passed to clsLogException together with the workstation;
                    // the instance is not kept.
                    clsLogException LE;
                    LE = new clsLogException(ex, clsVariablen.Workstation);
                    // The error is shown to the user, and the tick ends; the lock is released in
                    // finally.
                    MessageBox.Show(ex.Message, "Bonierfenster");
                }
                finally
                {
                    lockReadChip = false;
                }
            }
        }


        /// <summary>
        /// Prüft, ob das Chip-Guthaben die Tischsumme deckt, und setzt Zwischenbon-Button und Anzeige
        /// </summary>
        /// <param name="tisumme">Tischsumme</param>
        /// <param name="chipvalue">Guthaben des Chips</param>
        /// <param name="cd">Details des Chipbenutzers</param>
        private void CheckChipValueTooSmall(double tisumme, double chipvalue, int chipRetval, clsChipDetails cd)
        {
            // A shortage disables the button and sets the low-credit flag unless the details carry
            // NichtAbbuchen. NichtAbbuchen enables the button and blanks the label even when the
            // credit is too small.
            if (tisumme > chipvalue)
            {
                // With details present, only chips without NichtAbbuchen get the low-credit flag
                // and a disabled button.
                if (cd != null)
                {
                    if (!cd.NichtAbbuchen)
                    {
                        isChipButtonDisabledValueTooSmall = true;
                        if (btnZwBon.Enabled) btnZwBon.Enabled = false;
                    }
                }


                if(cd != null)
                {
                    if (cd.NichtAbbuchen)
                    {
                        isChipButtonDisabledValueTooSmall = false;
                            btnZwBon.Enabled = true;
                        lblChip.Text = string.Empty;
                    }
                    else lblChip.Text = "Guthaben zu gering";
                    
                }
                else
                {
                    // Without details the chip is handled as a normal chip: a total of 20.00
                    // against a credit of 15.00 disables the button and shows the low-credit text.
                    isChipButtonDisabledValueTooSmall = true;
                    if (btnZwBon.Enabled) btnZwBon.Enabled = false;
                    lblChip.Text = "Guthaben zu gering";
                }
            }
            else
            {
                // Sufficient credit always clears the flag and enables the button; NichtAbbuchen
                // only leaves the label empty instead of showing the sufficient-credit text.
                isChipButtonDisabledValueTooSmall = false;
                if (!btnZwBon.Enabled)
                    btnZwBon.Enabled = true;
               
                if (cd != null)
                {
                    if (cd.NichtAbbuchen)

                        lblChip.Text = string.Empty;
                    else
                        lblChip.Text = "Guthaben ausreichend";
                }
                else
                {
                    lblChip.Text = "Guthaben ausreichend";
                }

            }

        }

        #region chip checks

        /// <summary>
        /// zeigt chipeigene Meldungen
        /// </summary>
        /// <param name="message"></param>
        private void ShowChipMessageBox(string message)
        {
            // Shows the chip message modally in frmShowMessageBoxH and blocks the tick until it is
            // closed.
            frmShowMessageBoxH fsmb = new frmShowMessageBoxH(message);
            fsmb.ShowDialog();
        }

        /// <summary>
        /// zeigt chipeigene Meldungen
        /// </summary>
        /// <param name="message"></param>
        /// <param name="buttons"></param>
        private DialogResult ShowChipMessageBox(string message, MessageBoxButtons buttons)
        {
            // This overload uses frmShowMessageBox with a fixed title and returns the user's
            // choice.
            frmShowMessageBox fsmb = new frmShowMessageBox(message, "Meldung", buttons);
            return fsmb.ShowDialog();
        }

       #endregion chip checks

        private void btnZwBon_EnabledChanged(object sender, EventArgs e)
        {
            String info = "TEST";
        }

        /// <summary>
        /// Switches back from the menu-order display to the article panel and sends the "C" command
        /// to the till.
        /// </summary>
        private void sbButton1_Click(object sender, EventArgs e)
        {   
            pnArtikel.Visible = true;
            pnMBDisp.Visible = false;
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
        }

        /// <summary>
        /// Sends the Tag of the first selected menu order with the OK command; without a selection
        /// the user is only asked to choose one.
        /// </summary>
        private void btnMBOk_Click(object sender, EventArgs e)
        {
            if (lstMBDisp.SelectedItems.Count > 0)
                KassePelrivexFilePCOM.WriteKasseFile("OK", lstMBDisp.SelectedItems[0].Tag.ToString(), _MKD.WS);
            else MessageBox.Show("Bitte wählen sie eine Menübestellung aus");
        }

        private void btnAltTab_Click(object sender, EventArgs e)
        {
            // Sends Alt+Tab as keystrokes to the active window to switch applications.
            SendKeys.Send("%{TAB}");
        }

        public void StartProg(String befehl)
        {
            // Makes the background mask the main form of the SQL handler; the command string is
            // not read.
            clsVariablen.SqlHandler.FormHauptmaske = clsVariablen.Hintergrundmaske;
        }

        public void EndeProg(String befehl)
        {
        }

        private void cboEditBonsort_MouseClick(object sender, MouseEventArgs e)
        {
            // Opens the list of the combo box on any click, not only on its arrow.
            cboEditBonsort.DroppedDown = true;
        }

        private void button1_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Places the add-article panel over pnAnzeige, switches off delete mode, and makes the
        /// description box the keypad target. It stops tmTg while the panel is open and loads the
        /// unfiltered article list.
        /// </summary>
        private void btnAddArtikel_Click(object sender, EventArgs e)
        {
            pnAddArtikel.Location = pnAnzeige.Location;
            pnAddArtikel.Visible = true;
            txtSelectArbez.Text = string.Empty;
            isAddArtikelAktiv = true;
            btnDelArtikel.BackColor = Color.LightGreen;
            _delArtikel = false;
            pnAddArtikel.Enabled = true;
            txtArSelect = txtSelectArbez;
            dvArtikel.Enabled = true;
            pnArSelect2.Enabled = true;
            tmTg.Enabled = false;
            GetArtikelSortedAndSelected(string.Empty, string.Empty);
            txtSelectArbez.Focus();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Hides the panel and ends add mode, so clicks on pnArtikel no longer add articles.
            pnAddArtikel.Visible = false;
            isAddArtikelAktiv = false;
        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            // Filters again on every text change, using the description as typed and the card
            // letter in upper case.
            GetArtikelSortedAndSelected(txtSelectArbez.Text, txtSelectKarte.Text.ToUpper());
        }

        /// <summary>
        /// Builds the article query from fixed parts plus "?" placeholders, binds the user input as
        /// parameters and fills the grid with article number and description.
        /// </summary>
        private void GetArtikelSortedAndSelected(string arbez, string arkarte)
        {
            String sqlStr = string.Empty;
            List<string> sqlParams = new List<string>();
            try
            {

            

                // The shared connection is opened only when it is Closed; in any other state it is
                // used as it is.
                if (clsVariablen.psqlCon.State == ConnectionState.Closed)
                    clsVariablen.psqlCon.Open();

                
                DataTable dtKaarsql = new DataTable();

                // Both base queries already contain WHERE, so every later condition is joined with
                // AND.
                sqlStr = "SELECT arnr as Nr, arbez as Bezeichnung FROM " + clsVariablen.SqlHandler.help.DB_NameEX_AR + "kaarsql WHERE arbez != '.'";

                if(clsVariablen.BetriebsnummerPruefenArtikelsuche)
                {
                    // With the business number check switched on, only articles whose export row
                    // in kaarxsql matches Betriebsnummer are listed; the number is put into the
                    // text directly, not as a parameter.
                    sqlStr = "SELECT arnr as Nr, arbez as Bezeichnung FROM " + clsVariablen.SqlHandler.help.DB_NameEX_AR + "kaarsql INNER JOIN " + clsVariablen.SqlHandler.help.DB_NameEX_AR + "kaarxsql ON arnr = arxnr WHERE arbez != '.' AND arxexporttofil = " + clsVariablen.Betriebsnummer.ToString();
                }
                
                // When IsEkistVk is false, articles with a non-zero areinkauf are left out as
                // well; inactive articles are always left out.
                if (!_MKD.KasseDaten.IsEkistVk)
                {
                    if (!sqlStr.Contains("WHERE"))
                    {
                        sqlStr += " WHERE";
                    }
                    else sqlStr += " AND";
                    sqlStr += " areinkauf = 0 AND arinaktiv = 0";
                }
                else 
                {
                    if (!sqlStr.Contains("WHERE"))
                    {
                        sqlStr += " WHERE";
                    }
                    else sqlStr += " AND";
                    sqlStr += " arinaktiv = 0";
                
                }
                if (!string.IsNullOrEmpty(arbez))
                {
                    if (!sqlStr.Contains("WHERE"))
                    {
                        sqlStr += " WHERE";
                    }
                    else sqlStr += " AND";
                    // Lower-casing both the column and the search text gives a case-insensitive
                    // substring match, for example "Cola" becomes the parameter "%cola%".
                    sqlStr += " LCASE(arbez) LIKE ?";
                    sqlParams.Add("%" + arbez.ToLower() + "%");
                }
                if (!string.IsNullOrEmpty(arkarte))
                {
                    if (!sqlStr.Contains("WHERE"))
                    {
                        sqlStr += " WHERE";
                    }
                    else sqlStr += " AND";
                    sqlStr += " (arku_a LIKE ? OR arku_b LIKE ? OR arku_c LIKE ? OR arku_d LIKE ? OR arku_e LIKE ? OR arku_f LIKE ? OR arku_g LIKE ? OR arku_h LIKE ? OR arku_i LIKE ? OR arku_j LIKE ? OR arku_k LIKE ? OR arku_l LIKE ? OR arku_m LIKE ? OR arku_n LIKE ?)";
                    // Fourteen identical parameters for the fourteen placeholders arku_a to
                    // arku_n; placeholders are bound by position, so the count and the order of
                    // the appends must stay in step with the text.
                    for (int i = 0; i < 14; i++)
                        sqlParams.Add("%" + arkarte + "%");
                }

                sqlStr += " ORDER BY arnr";

                Pervasive.Data.SqlClient.PsqlCommand psqlCmd = new Pervasive.Data.SqlClient.PsqlCommand(sqlStr, clsVariablen.psqlCon);
                foreach (string paramValue in sqlParams)
                {
                    // Parameters are created without names through the DbCommand base class and
                    // bound in list order.
                    System.Data.Common.DbParameter param = ((System.Data.Common.DbCommand)psqlCmd).CreateParameter();
                    param.Value = paramValue;
                    ((System.Data.Common.DbCommand)psqlCmd).Parameters.Add(param);
                }

                Pervasive.Data.SqlClient.PsqlDataAdapter adapter = new Pervasive.Data.SqlClient.PsqlDataAdapter(psqlCmd);
                adapter.Fill(dtKaarsql);

                // The new table replaces the grid's data source on each search.
                dvArtikel.DataSource = dtKaarsql;
            }
            catch (Exception ex)
            {
                String message = ex.Message;
                String stack = ex.StackTrace;
                // On any error the message and stack trace are shown and the grid is emptied.
                MessageBox.Show("Fehler bei GetArtikel " + ex.Message + " Stack: " + ex.StackTrace);
                dvArtikel.DataSource = null;
            }
            finally
            {
                // Runs after success and after failure; with columns present it sizes the number
                // and description columns to their contents.
                if (dvArtikel.Columns.Count > 0)
                {
                    dvArtikel.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                    dvArtikel.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                }
            }
        }

        private void dvArtikel_RowStateChanged(object sender, DataGridViewRowStateChangedEventArgs e)
        {
        }

        private void dvArtikel_SelectionChanged(object sender, EventArgs e)
        {
            if (dvArtikel.SelectedRows.Count > 0)
            {
                int nr = 0;
                // The number in the first cell of the selected row is kept as five digits with
                // leading zeros, for example 42 becomes "00042".
                if (int.TryParse(dvArtikel.SelectedRows[0].Cells[0].Value.ToString(), out nr))
                {
                    _AddArnr = String.Format("{0:D5}", nr);
                }
            }
        }

        #region Add Artikel
        /// <summary>
        /// In add mode, and not in delete mode, a click books the last selected article. It sends
        /// it with "00000" and the current section, as in "00042|00000|3".
        /// </summary>
        private void pnArtikel_Click(object sender, EventArgs e)
        {
            if (isAddArtikelAktiv)
            {
                if (_delArtikel) return;
                string ArtikelNr = String.Format("{0:D5}", 0);
                string artikelSpBuchen = _AddArnr + "|" + ArtikelNr + "|" + aktSparte;
                KassePelrivexFilePCOM.WriteKasseFile("ADDARTIKEL", artikelSpBuchen, _MKD.WS);

            }
        }
        #endregion Add Artikel
        private void btnDelArtikel_Click(object sender, EventArgs e)
        {
            // The button's colour holds the mode: red means delete mode is on, so the click
            // switches it off and shows the add button again.
            if (btnDelArtikel.BackColor == Color.Red)
            {
                btnDelArtikel.BackColor = Color.LightGreen;
                _delArtikel = false;
                btnAddArtikel.Visible = true;
            }
            else
            {
                // Turning delete mode on also ends add mode and hides the add button.
                btnDelArtikel.BackColor = Color.Red;
                _delArtikel = true;
                isAddArtikelAktiv = false;
                btnAddArtikel.Visible = false;
            }
        }

        private void btnArq_Click(object sender, EventArgs e)
        {
            // The target text box gets focus first so the keystrokes sent below land in it.
            txtArSelect.Focus();
            if ((sender as Button).Tag != null)
            {
                // A key with Tag "BACK" deletes one character; every other key types its own
                // caption.
                if ((sender as Button).Tag.ToString() == "BACK") 
                { 
                    SendKeys.Send("{BACKSPACE}");
                    return;
                }
            }
            SendKeys.Send((sender as Button).Text);
        }

        private void txtSelectArbez_Enter(object sender, EventArgs e)
        {
            // The text box last entered becomes the target of the on-screen keypad and of the
            // clear key.
            txtArSelect = sender as TextBox;
        }

        private void btnArClear_Click(object sender, EventArgs e)
        {
            txtArSelect.Text = string.Empty;
        }

        private void btnGang_Click(object sender, EventArgs e)
        {
            int gang = 0;

            // A numeric entry is turned into a course article number by adding 9900, for example
            // "2" becomes 9902, booked as "09902" when the course list contains it.
            if (int.TryParse(txtEingabe.Text.Trim(), out gang))
            {
                int gaang = gang + 9900;

                if (_dicGaenge.Contains(gaang))
                {
                    // Course 0 is booked directly only when the zero key was pressed; otherwise
                    // the course dialog opens as for an unknown or non-numeric entry.
                    if (gang == 0)
                    {
                        if (isNullPressed)
                        {
                            ResetMengenEingabe();
                            WriteBonierungToCode("+", 1000, String.Format("{0:D5}", gaang), aktTiPos, "0", 0);
                            return;
                        }
                    }
                    else
                    {
                        ResetMengenEingabe();
                        WriteBonierungToCode("+", 1000, String.Format("{0:D5}", gaang), aktTiPos, "0", 0);
                        return;
                    }
                }
            }
            // Course change is allowed only when positions exist and the last position does not
            // have "J" in column 6. No position whose Tag equals the current table position may
            // have "J" there, and the current position must not be in hashTiPos.
            bool canGangChange = false;
            if (lstPositionen.Items.Count > 0)
            {
                if (lstPositionen.Items[lstPositionen.Items.Count - 1].SubItems[6].Text != "J")
                    canGangChange = true;


                foreach (ListViewItem prDaten in lstPositionen.Items)
                {

                    if (prDaten.Tag.ToString() == aktTiPos)
                    {
                        if (prDaten.SubItems[6].Text == "J")
                        {
                            canGangChange = false;
                        }
                    }
                }

                if (hashTiPos.Count > 0)
                {
                    if (hashTiPos.Contains(aktTiPos))
                    {
                        canGangChange = false;
                    }
                }
            }

            // tmTg is stopped while the modal course dialog is open.
            tmTg.Enabled = false;
            DboxGaengeH dBox = new DboxGaengeH(_MKD, canGangChange);

            dBox.ShowDialog();

            // Result 0 cancels, switches the lock timer back on when the lock is active, and logs
            // it. Results 1 and 2 book the chosen article with "0" or "1", and any other result
            // books nothing.
            switch (dBox.Retval)
            {
                case 0: //Abbrechen
                    if (_MKD.KasseDaten.SchlossAktiviert)
                    {
                            _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
                    }
                    WriteLog.WriteLogMaske("Maske->Code:  C");
                    break;
                case 1: //Gang 1
                    WriteBonierungToCode("+", 1000, dBox.Artikelnummer, aktTiPos, "0", 0);
                    break;
                case 2: //Gang 2
                    WriteBonierungToCode("+", 1000, dBox.Artikelnummer, aktTiPos, "1", 0);
                    break;
            }

            // tmTg starts again with a fresh start time when leaving the table after a number of
            // minutes is set. It also starts when manual login after a number of minutes is set
            // and the lock is off or deactivated.
            if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 || (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated)))
            {
                tmTg.Enabled = true;
                vglDateTime = DateTime.Now;
            }




        }

        private void pnBeilKarte_Paint(object sender, PaintEventArgs e)
        {
        }

        private void DboxBonieren_ResizeEnd(object sender, EventArgs e)
        {
        }

        private void btnFunktionen_Click(object sender, EventArgs e)
        {
            // Each of the four panels flips its own visibility, so the function panel and the
            // info, article and section panels swap places only when they start in opposite
            // states.
            pnFunktionen.Visible = !pnFunktionen.Visible;
            pnInfo.Visible = !pnInfo.Visible;
            pnArtikel.Visible = !pnArtikel.Visible;
            pnSparten.Visible = !pnSparten.Visible;
         }

        private void lstMBDisp_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void lblRetr_Click(object sender, EventArgs e)
        {

        }

        private void lblTischnummer_Click(object sender, EventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            // Releases the designer's component container before the base form disposes itself.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
