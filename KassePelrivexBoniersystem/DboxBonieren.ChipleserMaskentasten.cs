/*
 * Polls the configured chip reader on each timer tick and takes the balance either from the chip
 * or from a stored chip record. It compares that balance with the table sum, enables or disables
 * the payment button btnZwBon, and publishes each change as a CHIPSTATUS kasse file for the
 * workstation. The tick keeps its state across calls in vglchipbenutzer, isChipStatusSent,
 * chipValue, isChipButtonDisabledValueTooSmall and btnZwBon.Enabled, which marks a chip as already
 * read. The mask buttons drive an article search panel fed by a parameterised Pervasive query, its
 * on-screen keyboard, ADDARTIKEL messages and a course dialog that books course articles.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Windows.Threading;
using System.Drawing;
using System.Data;
using System.Threading;
using System.Diagnostics;
using SS_Kasse;
using SS_Kasse.Additionals;
using Pervasive.Data.SqlClient;
using WpfKb.Controls;
using PelrivexKasseElPayInterface;
using System.Collections;


namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {

        #region Chip

        /// <summary>
        /// Liest den Chip aus in einen Timer Tick    
        /// </summary>
        private void tgChipleser_Tick(object sender, EventArgs e)
        {

            #region Aktive Boniersysteme

            // Skips the poll while a booking, storno, up/down move, price refresh, load or an
            // earlier tick is running. This return comes before the try, so lockReadChip keeps
            // whatever value it had.
            if (isBonierungAktiv || isStornoAktiv || isUpDown || isPreiseRefreshAktiv || this.isLoading || lockReadChip)
            {
                return;
            }

            // The lock is taken here and cleared in the finally block, so every exit inside the
            // try releases it, including the early returns. A tick raised again while a modal
            // message box from this tick is open returns at the guard above.
            lockReadChip = true;
            double tisumme = 0;
            try
            {
                try
                {
                    // The table sum label is parsed with the current culture. Empty or unparsable
                    // text counts as 0, so any non-negative balance then counts as sufficient.
                    tisumme = Double.Parse(this.lblSuTisch.Text);
                }
                catch
                {
                    tisumme = 0;
                }
                #endregion

                // With ChipPolling off, the tick only takes and releases the lock.
                if (_MKD.KasseDaten.ChipPolling)
                {

                    // The reader type letter is trimmed before the switch. M, E and Z have
                    // handlers, while P, C, B, S, G and any other letter do nothing.
                    string chipType = _MKD.KasseDaten.Chipleser.Trim();

                    switch (chipType)
                    {
                        case "M":
                            // DoPoll reports whether a chip lies on the reader, and chipPres keeps
                            // that answer for the rest of the tick.
                            chipPres = clsVariablen.m_mprChipLeser.DoPoll();
                            // A locked chip keeps showing the lock text on every tick until it is
                            // removed, which clears isChipLocked just below.
                            if (chipPres && isChipLocked)
                            {
                                lblChip.Text = @"CHIP GESPERRT";
                                return;
                            }

                            if (!chipPres)
                                this.isChipLocked = false;

                            // No chip, button off and no low-balance block means the reader is
                            // idle. The last user number is forgotten so the next chip is read
                            // afresh, and the ready text is shown.
                            if (!chipPres && !btnZwBon.Enabled && !this.isChipButtonDisabledValueTooSmall)
                            {
                                this.isChipButtonDisabledValueTooSmall = false;
                                this.vglchipbenutzer = 0;

                                this.lblChip.Text = String.Empty;
                                this.lblGastname.Text = String.Empty;
                                this.lblGastKurz.Text = String.Empty;
                                this.lblChip.Text = @"CHIP-Leser bereit";

                                return;
                            }

                            if (!this.isChipButtonDisabledValueTooSmall)
                            {
                                // A disabled button with a chip present means this chip has not
                                // been read yet. A true result from ReadVend is treated as a read
                                // error.
                                if (chipPres && !btnZwBon.Enabled)
                                {
                                    if (clsVariablen.m_mprChipLeser.ReadVend())
                                    {
                                        this.ShowChipMessageBox("Ein Fehler ist aufgetreten: ");
                                        btnZwBon.Enabled = false;
                                    }
                                    else if (btnZwBon.Enabled = chipPres)
                                    {
                                        // If the user number is the same as the one remembered
                                        // earlier, the tick returns without touching the display
                                        // or the status file.
                                        if (this.vglchipbenutzer == long.Parse(clsVariablen.m_mprChipLeser.UserNbr))
                                        {
                                            return;
                                        }


                                        this.vglchipbenutzer = long.Parse(clsVariablen.m_mprChipLeser.UserNbr);

                                        // For a record marked AbbuchenIntern, the balance comes
                                        // from the record and is written into the reader object
                                        // with a fixed maximum. Otherwise, and when there is no
                                        // record, the chip's own value is used.
                                        clsChipDetails details = GetChipDetails(this.vglchipbenutzer);
                                        string formantSaldo = String.Empty;

                                        if (details != null)
                                        {

                                            if (details.AbbuchenIntern)
                                            {
                                                formantSaldo = details.FormatedSaldo;
                                                this.chipValue = details.Saldo;
                                                clsVariablen.m_mprChipLeser.Value = details.USaldo;
                                                clsVariablen.m_mprChipLeser.Maxvalue = 999999999;
                                            }
                                            else
                                            {
                                                formantSaldo = clsVariablen.m_mprChipLeser.StrValue;
                                                this.chipValue = clsVariablen.m_mprChipLeser.DblValue;
                                            }
                                        }
                                        else
                                        {
                                            formantSaldo = clsVariablen.m_mprChipLeser.StrValue;
                                            this.chipValue = clsVariablen.m_mprChipLeser.DblValue;
                                        }

                                        // Nachricht an andere Boniermaschinen
                                        this.isChipPolling = true;
                                        // The CHIPSTATUS file is written only once per inserted
                                        // chip. isChipStatusSent is cleared again when the chip is
                                        // taken off.
                                        if (!this.isChipStatusSent)
                                        {

                                            // GetUebergabeString supplies the reader's current
                                            // state as the file content for workstation _MKD.WS.
                                            KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_mprChipLeser.GetUebergabeString(), _MKD.WS);
                                            this.isChipStatusSent = true;
                                        }
                                        lblGastKurz.Text = "ChipBenutzer: " + clsVariablen.m_mprChipLeser.UserNbr;
                                        lblGastname.Text = "Details: Preis" + clsVariablen.m_mprChipLeser.PriceList + " Guthaben: " +  formantSaldo;
                                    }
                                }

                                else if (!chipPres && btnZwBon.Enabled)
                                {
                                    this.vglchipbenutzer = 0;
                                    this.isChipPolling = true;
                                    clsVariablen.m_mprChipLeser.SetValuesToNull();
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_mprChipLeser.GetUebergabeString(), _MKD.WS);
                                    btnZwBon.Enabled = chipPres;


                                    lblChip.Text = String.Empty;
                                    this.lblGastname.Text = String.Empty;
                                    lblGastKurz.Text = String.Empty;
                                    this.isChipButtonDisabledValueTooSmall = false;
                                    this.isChipLocked = false;
                                    this.isChipStatusSent = false;
                                }
                            }
                            else
                            {
                                // While the low-balance block is active, only removal of the chip
                                // is handled here, with the same reset as a normal removal.
                                if (!chipPres)
                                {
                                    this.vglchipbenutzer = 0;
                                    this.isChipPolling = true;
                                    clsVariablen.m_mprChipLeser.SetValuesToNull();
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_mprChipLeser.GetUebergabeString(), _MKD.WS);

                                    btnZwBon.Enabled = chipPres;
                                    lblChip.Text = String.Empty;
                                    this.lblGastname.Text = String.Empty;
                                    lblGastKurz.Text = String.Empty;
                                    this.isChipButtonDisabledValueTooSmall = false;
                                    this.isChipLocked = false;
                                    this.isChipStatusSent = false;
                                }
                            }

                            // Each tick that reaches this point with a chip present re-runs
                            // CheckChip for the remembered user number. For AbbuchenIntern records
                            // it also refreshes chipValue from the stored balance, so a changed
                            // balance is seen without removing the chip.
                            if (chipPres)
                            {
                                int retval = CheckChip(this.vglchipbenutzer);

                                clsChipDetails details = GetChipDetails(this.vglchipbenutzer);
                                if (details != null)
                                {
                                    if (details.AbbuchenIntern)
                                        this.chipValue = details.Saldo;
                                }

                                // Result 1 leaves everything as it is. Result 2 compares sum and
                                // balance: a sum of 25.00 against a balance of 20.00 blocks
                                // payment with "Guthaben zu gering", while 20.00 against 20.00
                                // allows it. Result 3 enables payment without a balance check, and
                                // any other result changes nothing.
                                if (retval == 1)
                                    return;

                                if (retval == 2)
                                {
                                    if (tisumme > this.chipValue)
                                    {
                                        this.isChipButtonDisabledValueTooSmall = true;
                                        this.btnZwBon.Enabled = false;
                                        this.lblChip.Text = @"Guthaben zu gering";
                                    }
                                    else
                                    {
                                        this.isChipButtonDisabledValueTooSmall = false;
                                        this.btnZwBon.Enabled = true;
                                        this.lblChip.Text = @"Guthaben ausreichend";
                                    }
                                }
                                else if (retval == 3)
                                {
                                    this.isChipButtonDisabledValueTooSmall = false;
                                    this.btnZwBon.Enabled = true;
                                    this.lblChip.Text = @"Karte gültig";
                                }
                            }

                            break;

                        case "E":
                            //Evis Casio
                            chipPres = clsVariablen.m_ChipEvis.DoPoll();
                            
                            // The Evis chip is read only while the button is off and no
                            // low-balance block is active. A read error shows the reader's error
                            // status and ends the tick with payment disabled.
                            if (chipPres)
                            {

                                // This lookup serves the repeat balance check for a chip that is
                                // already read; after a fresh read it is done again.
                                clsChipDetails details = GetChipDetails(clsVariablen.m_ChipEvis.BenutzerNr);
                                if (!this.btnZwBon.Enabled && !isChipButtonDisabledValueTooSmall)
                                {
                                    if (clsVariablen.m_ChipEvis.ReadVend())
                                    {
                                        this.ShowChipMessageBox(@"Ein Fehler ist aufgetreten: " + clsVariablen.m_ChipEvis.ErrorStatus.ToString());
                                        btnZwBon.Enabled = false;
                                        return;
                                    }

                                    details = GetChipDetails(clsVariablen.m_ChipEvis.BenutzerNr);

                                    if (details != null)
                                    {
                                        // Here the stored balance is used only when both Abbuchen
                                        // and AbbuchenIntern are set, whereas the display code
                                        // further down needs only AbbuchenIntern.
                                        if (details.Abbuchen && details.AbbuchenIntern)
                                        {
                                            this.chipValue = details.Saldo;
                                            clsVariablen.m_ChipEvis.Maxvalue = 999999999;
                                            clsVariablen.m_ChipEvis.Value = details.USaldo;
                                        }
                                        else
                                        {
                                            this.chipValue = clsVariablen.m_ChipEvis.DblValue;
                                        }
                                    }
                                    else
                                    {
                                        this.chipValue = clsVariablen.m_ChipEvis.DblValue;
                                    }
                                }

                                // For a chip already known from an earlier tick, only the balance
                                // against the current table sum is checked again.
                                if (this.vglchipbenutzer == clsVariablen.m_ChipEvis.BenutzerNr)
                                {
                                    CheckChipValueTooSmall(tisumme, this.chipValue, this.vglChipChecking, details);
                                    lockReadChip = false;
                                    return;
                                }

                                this.vglchipbenutzer = clsVariablen.m_ChipEvis.BenutzerNr;

                                this.isChipPolling = true;

                                // The first tick for a new chip sets isBonierungAktiv. Until that
                                // flag is cleared, later ticks return at the guard at the top;
                                // this tick then asks CheckChip about the user number.
                                if (!this.isChipStatusSent)
                                {
                                    isChipStatusSent = true;
                                    this.isBonierungAktiv = true;

                                    int retval = this.CheckChip(clsVariablen.m_ChipEvis.BenutzerNr);
                                    // Result 1 stops the polling timer, marks it as stopped,
                                    // disables payment and clears the guest labels.
                                    // Application.DoEvents lets the label text paint before the
                                    // status file is written.
                                    if (retval == 1)
                                    {
                                        isChipTimerStopped = true;
                                        tgChipleser.Stop();
                                        btnZwBon.Enabled = false;
                                        this.isChipButtonDisabledValueTooSmall = false;
                                        this.isChipLocked = false;
                                        this.vglchipbenutzer = 0;
                                        lockReadChip = false;
                                        this.lblChip.Text = "Chip nicht vorhanden oder gesperrt";
                                        this.lblGastname.Text = String.Empty;
                                        this.lblGastKurz.Text = String.Empty;
                                        Application.DoEvents();

                                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipEvis.GetUebergabeString(), _MKD.WS);
                                        return;
                                    }

                                    // For any other result the status is published, and the first
                                    // guest line shows the user number followed by the record's
                                    // name when a record exists.
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipEvis.GetUebergabeString(), _MKD.WS);

                                    lblGastKurz.Text = @"ChipBenutzer: " + clsVariablen.m_ChipEvis.BenutzerNr  + " " + (details != null ? details.Name : String.Empty);

                                    string formatSaldo = string.Empty;

                                    if (details != null)
                                    {
                                        if (details.AbbuchenIntern)
                                        {
                                            formatSaldo = details.FormatedSaldo;
                                            this.chipValue = details.Saldo;
                                        }
                                        else
                                        {
                                            formatSaldo = clsVariablen.m_ChipEvis.StrValue;
                                            this.chipValue = clsVariablen.m_ChipEvis.DblValue;
                                        }
                                    }
                                    else
                                    {
                                        formatSaldo = clsVariablen.m_ChipEvis.StrValue;
                                        this.chipValue = clsVariablen.m_ChipEvis.DblValue;
                                    }

                                    // The price list and balance line appears only for records
                                    // marked Abbuchen or AbbuchenIntern; without a record it stays
                                    // empty.
                                    if(details != null && (details.Abbuchen || details.AbbuchenIntern))
                                      lblGastname.Text = @"Details: " + "Preis" + clsVariablen.m_ChipEvis.PreisKat + " Guthaben: " + formatSaldo;
                                    else
                                        lblGastname.Text = @"";
                                }
                                else
                                {
                                    //wenn keine daten mehr geholt werden 
                                    //prüft die aktuelle Rechung schon gebucht ist
                                    CheckChipValueTooSmall(tisumme, this.chipValue, this.vglChipChecking, details);
                                }
                            }
                            else
                            {
                                if (!chipPres)
                                {
                                    // The status file is rewritten only if the removed chip had
                                    // enabled payment or was blocked for low balance. The reset of
                                    // flags and labels after this block runs on every tick without
                                    // a chip and also clears vglChipChecking.
                                    if (btnZwBon.Enabled || this.isChipButtonDisabledValueTooSmall)
                                    {
                                        this.vglchipbenutzer = 0;
                                        this.isChipPolling = true;
                                        clsVariablen.m_ChipEvis.SetValuesToNull();
                                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipEvis.GetUebergabeString(), _MKD.WS);

                                        btnZwBon.Enabled = chipPres;
                                        lblChip.Text = String.Empty;
                                        this.lblGastname.Text = String.Empty;
                                        lblGastKurz.Text = String.Empty;
                                        this.isChipButtonDisabledValueTooSmall = false;
                                        this.isChipLocked = false;
                                        isChipStatusSent = false;
                                    }
                                    this.isChipButtonDisabledValueTooSmall = false;
                                    this.isChipLocked = false;
                                    this.vglchipbenutzer = 0;
                                    lblChip.Text = String.Empty;
                                    this.lblGastname.Text = String.Empty;
                                    lblGastKurz.Text = String.Empty;
                                    vglChipChecking = 0;
                                    lockReadChip = false;
                                    lblChip.Text = "CHIP-Leser bereit";
                                    return;                                

                                }
                            }
                            break;


                        case "Z":
                            // Kaufmann
                            chipPres = true;
                            // Any Poll result other than Ok counts as no chip, so a reader error
                            // is handled like an empty reader.
                            if (clsVariablen.m_ChipKaufmann.Poll() != IKaufmannActiveXLeser.Mr1ErrorResults.Ok)
                            {
                                chipPres = false;
                            }

                            // cdetails stays null unless the read branch or the repeat check below
                            // fills it. When it is null, the code falls back to the chip's own
                            // value.
                            clsChipDetails cdetails = null;
                            if (!chipPres)
                            {
                                // As with the Evis reader, the status file is written again only
                                // when the removed chip had enabled payment or was blocked.
                                // InitChipValues resets the reader object before its state is
                                // published.
                                if (btnZwBon.Enabled || this.isChipButtonDisabledValueTooSmall)
                                {
                                    this.vglchipbenutzer = 0;
                                    this.isChipPolling = true;
                                    clsVariablen.m_ChipKaufmann.InitChipValues();
                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);

                                    btnZwBon.Enabled = chipPres;
                                    lblChip.Text = String.Empty;
                                    this.lblGastname.Text = String.Empty;
                                    lblGastKurz.Text = String.Empty;
                                    this.isChipButtonDisabledValueTooSmall = false;
                                    this.isChipLocked = false;
                                    this.isChipStatusSent = false;
                                }
                                this.isChipButtonDisabledValueTooSmall = false;
                                this.isChipLocked = false;
                                this.vglchipbenutzer = 0;
                                lblChip.Text = String.Empty;
                                this.lblGastname.Text = String.Empty;
                                lblGastKurz.Text = String.Empty;
                                vglChipChecking = 0;
                                lockReadChip = false;
                                lblChip.Text = "CHIP-Leser bereit";
                                return;

                            }

                            if (chipPres)
                            {
                                if (!btnZwBon.Enabled && !this.isChipButtonDisabledValueTooSmall)
                                {
                                    // The result of ReadChipInfo is converted to double, and any
                                    // non-zero value is treated as an error whose ErrorText is
                                    // shown.
                                    double cResult = (double)clsVariablen.m_ChipKaufmann.ReadChipInfo();
                                    
                                    if (cResult != 0)
                                    {
                                        this.ShowChipMessageBox(@"Ein Fehler ist aufgetreten: " + clsVariablen.m_ChipKaufmann.ErrorText);
                                        this.btnZwBon.Enabled = false;
                                        return;
                                    }
                                    cdetails = GetChipDetails(clsVariablen.m_ChipKaufmann.UserNumber);

                                    if (cdetails != null)
                                    {
                                        // With both flags set, the stored balance becomes
                                        // chipValue and its ISaldo form is written into the reader
                                        // object as ChipValueRow.
                                        if (cdetails.Abbuchen && cdetails.AbbuchenIntern)
                                        {
                                            this.chipValue = cdetails.Saldo;
                                            clsVariablen.m_ChipKaufmann.ChipValueRow = cdetails.ISaldo;
                                        }
                                        else
                                        {
                                            this.chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                        }
                                    }
                                    else
                                    {
                                        this.chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                    }

                                }

                                // For the chip already read, the record is fetched again and only
                                // the balance is re-checked against the table sum.
                                if (vglchipbenutzer == clsVariablen.m_ChipKaufmann.UserNumber)
                                {
                                    cdetails = GetChipDetails(clsVariablen.m_ChipKaufmann.UserNumber);
                                    CheckChipValueTooSmall(tisumme, this.chipValue, this.vglChipChecking, cdetails);
                                    lockReadChip = false;
                                    return;
                                }

                                this.vglchipbenutzer = clsVariablen.m_ChipKaufmann.UserNumber;
                                this.isChipPolling = true;


                                // The first tick for a new chip follows the same sequence as for
                                // the Evis reader: it sets isBonierungAktiv, calls CheckChip, and
                                // on result 1 stops the timer and publishes the state.
                                if (!this.isChipStatusSent)
                                {

                                    isChipStatusSent = true;
                                    this.isBonierungAktiv = true;
                                    int retval = this.CheckChip(clsVariablen.m_ChipKaufmann.UserNumber);
                                    if (retval == 1)
                                    {
                                        isChipTimerStopped = true;
                                        tgChipleser.Stop();
                                        btnZwBon.Enabled = false;
                                        this.isChipButtonDisabledValueTooSmall = false;
                                        this.isChipLocked = false;
                                        this.vglchipbenutzer = 0;
                                        lockReadChip = false;
                                        this.lblChip.Text = "Chip nicht vorhanden oder gesperrt";
                                        this.lblGastname.Text = String.Empty;
                                        this.lblGastKurz.Text = String.Empty;
                                        Application.DoEvents();

                                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);
                                        return;
                                    }

                                    string fSaldo = String.Empty;

                                    if (cdetails != null)
                                    {
                                        if (cdetails.AbbuchenIntern)
                                        {
                                            fSaldo = cdetails.FormatedSaldo;
                                            this.chipValue = cdetails.Saldo;
                                        }
                                        else
                                        {
                                            // Without an internal record, the balance text is the
                                            // chip value's plain ToString instead of the record's
                                            // FormatedSaldo.
                                            fSaldo = clsVariablen.m_ChipKaufmann.ChipValue.ToString();
                                            this.chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                        }
                                    }
                                    else
                                    {
                                        fSaldo = clsVariablen.m_ChipKaufmann.ChipValue.ToString();
                                        this.chipValue = clsVariablen.m_ChipKaufmann.ChipValue;
                                    }

                                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);

                                    // With ChipNurUidlesen set, only the identity is shown: the
                                    // record's name on the first line and the user number on the
                                    // second, or just the user number when there is no record.
                                    // Otherwise the user number, price list and balance are shown.
                                    if (!clsVariablen.ChipNurUidlesen)
                                    {
                                        lblGastKurz.Text = @"ChipBenutzer: " + clsVariablen.m_ChipKaufmann.UserNumber;
                                        lblGastname.Text = @"Details: " + "Preis" + clsVariablen.m_ChipKaufmann.PriceList + " Guthaben: " + fSaldo;
                                    }
                                    else
                                    {
                                        // Chip Name neuer vorangestellt
                                        if (cdetails != null)
                                        {
                                            lblGastKurz.Text = cdetails.Name;
                                            lblGastname.Text = @"ChipBenutzer: " + clsVariablen.m_ChipKaufmann.UserNumber;
                                        }
                                        else
                                        {
                                            lblGastKurz.Text = @"ChipBenutzer: " + clsVariablen.m_ChipKaufmann.UserNumber;
                                        }
                                    }
                                }
                                else
                                {
                                    //wenn keine daten mehr geholt werden 
                                    //prüft die aktuelle Rechung schon gebucht ist
                                    CheckChipValueTooSmall(tisumme, this.chipValue, this.vglChipChecking, cdetails);
                                }
                            }
                            break;

                        // These reader letters are accepted but have no polling code, so the tick
                        // ends without any change.
                        case "P":
                            break;

                        case "C":
                            break;
                        case "B":
                            break;

                        case "S":
                            break;

                        case "G":
                            break;

                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged through clsLogException with this workstation and shown
                // to the operator; the finally block still releases the lock.
                clsLogException lg = new clsLogException(ex, clsVariablen.Workstation);

                MessageBox.Show(ex.Message, "Bonierfenster");
            }
            finally
            {
                lockReadChip = false;
            }
        }

        /// <summary>
        /// prüft das Guthaben eines Chips/Karte
        /// </summary>
        /// <param name="tisumme">Aktuelle Zu Zahlen-Summe</param>
        /// <param name="chipvalue">Der Restbetrag des Chips</param>
        /// <param name="chipRetval">Aktuelle status von Chip</param>
        private void CheckChipValueTooSmall(double tisumme, double chipvalue, int chipRetval, clsChipDetails cd)
        {
            // Compares the table sum with the balance, strictly greater. Chips marked
            // NichtAbbuchen ignore the balance: payment stays enabled and the label is cleared.
            // Without a record, a short balance blocks payment as for a chip that is debited.
            if (tisumme > chipvalue)
            {
                
                // Only a record not marked NichtAbbuchen sets the block here. The block below then
                // sets the label and undoes the block for NichtAbbuchen records, e.g. sum 30
                // against balance 10 with NichtAbbuchen leaves payment enabled and the label
                // empty.
                if (cd != null)
                {
                    if (!cd.NichtAbbuchen)
                    {
                        this.isChipButtonDisabledValueTooSmall = true;
                        if (this.btnZwBon.Enabled)
                            this.btnZwBon.Enabled = false;

                    }
                }

                 if (cd != null)
                 {
                     if (cd.NichtAbbuchen)
                     {
                         this.isChipButtonDisabledValueTooSmall = false;
                         this.btnZwBon.Enabled = true;
                         lblChip.Text = String.Empty;
                     }
                     else
                        lblChip.Text = "Guthaben zu gering";
                 }
                 else
                 {
                     this.isChipButtonDisabledValueTooSmall = true;
                     this.btnZwBon.Enabled = false;
                     lblChip.Text = "Guthaben zu gering";
                 }
            }
            else
            {
                // A balance equal to or above the sum clears the block and re-enables payment;
                // e.g. sum 12.50 against balance 12.50 counts as sufficient. NichtAbbuchen records
                // only get an empty label.
                this.isChipButtonDisabledValueTooSmall = false;
                if (!this.btnZwBon.Enabled)
                    this.btnZwBon.Enabled = true;

                if (cd != null)
                {
                    if (cd.NichtAbbuchen)
                        lblChip.Text = String.Empty;
                    else
                        lblChip.Text = "Guthaben ausreichend";
                }
                else
                {
                    lblChip.Text = "Guthaben ausreichend";
                }
            }
        }

        /// <summary>
        /// Opens the shared message form modally. The calling tick waits until it is closed, while
        /// lockReadChip stays set.
        /// </summary>
        private void ShowChipMessageBox(string message)
        {
            frmShowMessageBox frmshowmsg = new frmShowMessageBox(message);
            frmshowmsg.ShowDialog();
        }
        /// <summary>
        /// Like the variant above, but with the fixed caption "Meldung" and the given buttons; it
        /// returns the operator's choice.
        /// </summary>
        private DialogResult ShowChipMessageBox(string message, MessageBoxButtons buttons)
        {
            frmShowMessageBox frmshowmsg = new frmShowMessageBox(message, "Meldung", buttons);
            return frmshowmsg.ShowDialog();
        }

        #endregion

        #region Buttons Maske
       
        private void btnZwBon_EnabledChanged(Object sender, EventArgs e)
        {
            String var = "TEST";
        }

        /// <summary>
        /// Switches from the menu order display back to the article panel and sends a "C" command
        /// file for this workstation.
        /// </summary>
        private void sbButton1_Click(object sender, EventArgs e)
        {
            pnArtikel.Visible = true;
            pnMBDisp.Visible = false;
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
        }

        /// <summary>
        /// The Tag of the first selected menu order is sent with OK; without a selection only a
        /// hint is shown.
        /// </summary>
        private void btnMBOk_Click(object sender, EventArgs e)
        {
            if (lstMBDisp.SelectedItems.Count > 0)
                KassePelrivexFilePCOM.WriteKasseFile("OK", lstMBDisp.SelectedItems[0].Tag.ToString(), _MKD.WS);
            else
                MessageBox.Show("Bitte wählen sie eine Menübestellung aus");
        }

        private void btnAltTab_Click(object sender, System.EventArgs e)
        {
            // In SendKeys syntax % stands for Alt, so this sends Alt+Tab to switch to another
            // window.
            SendKeys.Send("%{TAB}");
        }

        public void StartProg(string befehl)
        {
                    // Points the SQL handler's main form at the background mask.
                    clsVariablen.SqlHandler.FormHauptmaske =  (Form)clsVariablen.Hintergrundmaske;
        }
        public void EndeProg(string befehl)
        {
        }


        private void cboEditBonsort_MouseClick(object sender, MouseEventArgs e)
        {
            // Any click opens the drop-down list at once instead of waiting for the arrow.
            cboEditBonsort.DroppedDown = true;
        }

        private void button1_Click(object sender, EventArgs e)
        {
        }

        private void btnAddArtikel_Click(object sender, EventArgs e)
        {
            // Places the add-article panel over the display panel, leaves delete mode and disables
            // tmTg while the panel is open. txtArSelect is pointed at the name field so the
            // on-screen keys type into it.
            pnAddArtikel.Location = this.pnAnzeige.Location;
            pnAddArtikel.Visible = true;
            txtSelectArbez.Text = string.Empty;
            isAddArtikelAktiv = true;

            btnDelArtikel.BackColor = Color.LightGreen;
            _delArtikel = false;

            pnAddArtikel.Enabled = true;
            this.txtArSelect = txtSelectArbez; 
            dvArtikel.Enabled = true;
            pnArSelect2.Enabled = true;
            tmTg.Enabled = false;


            // Empty filters load the full article list.
            GetArtikelSortedAndSelected(string.Empty, string.Empty);

            txtSelectArbez.Focus();
        }
        private void btnClose_Click(object sender, EventArgs e)
        {
            // Leaving add mode means later clicks on the article panel send no ADDARTIKEL message.
            pnAddArtikel.Visible = false;
            isAddArtikelAktiv = false;
        }

        private void textBox1_TextChanged(object sender, System.EventArgs e)
        {
            // Re-queries on every text change, using the name text as typed and the card text
            // uppercased.
            GetArtikelSortedAndSelected(txtSelectArbez.Text, txtSelectKarte.Text.ToUpper());
        }

        /// <summary>
        /// Builds the article query step by step, runs it on the shared Pervasive connection and
        /// binds the result to dvArtikel; on error the grid is emptied. The '?' placeholders are
        /// positional, so sqlParameter must keep their order: the name pattern first, then the
        /// fourteen card patterns.
        /// </summary>
        private void GetArtikelSortedAndSelected(string arbez, string arkarte)
        {
            string sql = string.Empty;
            List<object> sqlParameter = new List<object>();
            try
            {
                // The shared connection is opened on demand when it is closed.
                if (clsVariablen.psqlCon.State == ConnectionState.Closed)
                    clsVariablen.psqlCon.Open();

                DataTable dtable = new DataTable();

                // Both base queries already contain WHERE, so every filter added later is joined
                // with AND.
                sql = "SELECT arnr as Nr, arbez as Bezeichnung FROM "
                    + clsVariablen.SqlHandler.help.DB_NameEX_AR + "kaarsql WHERE arbez != '.'";

                // With this setting, only articles whose extension row has arxexporttofil equal to
                // this Betriebsnummer are listed. The number is written straight into the query
                // text.
                if (clsVariablen.BetriebsnummerPruefenArtikelsuche)
                {
                    sql = "SELECT arnr as Nr, arbez as Bezeichnung FROM "
                                + clsVariablen.SqlHandler.help.DB_NameEX_AR + "kaarsql INNER JOIN "
                                + clsVariablen.SqlHandler.help.DB_NameEX_AR + "kaarxsql ON arnr = arxnr WHERE arbez != '.' AND arxexporttofil = " + clsVariablen.Betriebsnummer.ToString();
                }
                // Without IsEkistVk, purchase articles (areinkauf) are hidden in addition to
                // inactive ones.
                if (!_MKD.KasseDaten.IsEkistVk)
                {
                    if (!sql.Contains("WHERE"))
                    {
                        sql += " WHERE";
                    }
                    else
                        sql += " AND";

                    sql += " areinkauf = 0 AND arinaktiv = 0";
                }
                else
                {
                    if (!sql.Contains("WHERE"))
                    {
                        sql += " WHERE";
                    }
                    else
                        sql += " AND";

                    sql += " arinaktiv = 0"; // wg Erfassung Leihmünzen EK (Pfandverkauf)
                }


                // The name filter ignores case because both the text and the column are lowered;
                // e.g. "Cola" becomes the parameter "%cola%", matched anywhere in LCASE(arbez).
                if (!string.IsNullOrEmpty(arbez))
                {
                    if (!sql.Contains("WHERE"))
                    {
                        sql += " WHERE";
                    }
                    else
                        sql += " AND";

                    sql += " LCASE(arbez) LIKE ?";
                    sqlParameter.Add("%" + arbez.ToLower() + "%");
                }

                // The card filter matches when any of the fourteen arku columns contains the text.
                // The same pattern is added once per placeholder, e.g. "B" gives fourteen "%B%"
                // values.
                if (!string.IsNullOrEmpty(arkarte))
                {
                    if (!sql.Contains("WHERE"))
                    {
                        sql += " WHERE";
                    }
                    else
                        sql += " AND";

                    sql += " (arku_a LIKE ? OR arku_b LIKE ? " +
                        "OR arku_c LIKE ? OR arku_d LIKE ? " +
                        "OR arku_e LIKE ? OR arku_f LIKE ? " +
                        "OR arku_g LIKE ? OR arku_h LIKE ? " +
                        "OR arku_i LIKE ? OR arku_j LIKE ? " +
                         "OR arku_k LIKE ? OR arku_l LIKE ? " +
                        "OR arku_m LIKE ? OR arku_n LIKE ?)";
                    for (int i = 0; i < 14; i++)
                        sqlParameter.Add("%" + arkarte + "%");
                }

                // Sorting by article number keeps the list order stable between keystrokes.
                sql += " ORDER BY arnr";
                PsqlCommand cmd = new PsqlCommand(sql, clsVariablen.psqlCon);
                foreach (object value in sqlParameter)
                {
                    // Parameters are created without names and added in list order, which is what
                    // the positional placeholders require.
                    IDbDataParameter param = cmd.CreateParameter();
                    param.Value = value;
                    cmd.Parameters.Add(param);
                }
                PsqlDataAdapter oda = new PsqlDataAdapter(cmd);
                oda.Fill(dtable);

                dvArtikel.DataSource = dtable;
            }
            catch (Exception exErrMit)
            {
                string rrr = exErrMit.Message;
                string zz = exErrMit.StackTrace;

                MessageBox.Show("Fehler bei GetArtikel " + exErrMit.Message + " Stack: " + exErrMit.StackTrace);
                dvArtikel.DataSource = null;
            }
            finally
            {
                // Auto-sizes the number and name columns once the grid has columns. After an error
                // there is no data source and the step is skipped.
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
            // Stores the selected row's number padded to five digits, e.g. 42 becomes "00042". A
            // value that is not an integer leaves the previous number in place.
            if (dvArtikel.SelectedRows.Count > 0)
            {
                int arnrBuffer = 0;
                if (int.TryParse(dvArtikel.SelectedRows[0].Cells[0].Value.ToString(), out arnrBuffer))
                {
                    this._AddArnr = String.Format("{0:D5}", arnrBuffer);
                }
            }
        }



        private void pnArtikel_Click(object sender, EventArgs e)
        {
            // In add mode, a click sends the selected number, a fixed "00000" and the current
            // Sparte as one pipe-separated string, e.g. "00042|00000|" followed by aktSparte.
            // Delete mode suppresses the message.
            if (this.isAddArtikelAktiv)
            {
                if (this._delArtikel)
                    return;

                string artnrt = String.Format("{0:D5}", 0);

                string cmdstr = _AddArnr + "|" + artnrt + "|" + this.aktSparte;
                KassePelrivexFilePCOM.WriteKasseFile("ADDARTIKEL", cmdstr, _MKD.WS);
            }
        }

        private void btnDelArtikel_Click(object sender, EventArgs e)
        {
            // The button colour holds the delete-mode state, with red meaning active. Entering
            // delete mode ends add mode and hides the add button; leaving it shows the button
            // again but does not switch add mode back on.
            if (this.btnDelArtikel.BackColor == Color.Red)
            {
                this.btnDelArtikel.BackColor = Color.LightGreen;
                _delArtikel = false;
                this.btnAddArtikel.Visible = true;
            }
            else
            {
                this.btnDelArtikel.BackColor = Color.Red;
                this._delArtikel = true;
                this.isAddArtikelAktiv = false;
                this.btnAddArtikel.Visible = false;
            }
        }

        private void btnArq_Click(object sender, EventArgs e)
        {
            // The target box gets focus first because SendKeys types into the focused control. A
            // button tagged BACK sends a backspace; any other button sends its own text.
            this.txtArSelect.Focus();

            if ((sender as Button).Tag != null)
            {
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
            // Remembers whichever text box raised Enter, so the keyboard buttons and the clear
            // button act on it.
            txtArSelect = sender as TextBox;
        }

        private void btnArClear_Click(object sender, EventArgs e)
        {

            // Clears only the text box remembered from the last Enter event.
            txtArSelect.Text = String.Empty;
        }
        #endregion

        #region Gabg eintragen

        private void btnGang_Click(object sender, EventArgs e)
        {//gänge

            int intTiPos = 0;
            // A typed number selects a course directly: its article number is the number plus
            // 9900, e.g. 3 gives key 9903 and article "09903". It is booked for the current table
            // position only when that key is in _dicGaenge.
            if (int.TryParse(this.txtEingabe.Text.Trim(), out intTiPos))
            {
                int dicKey = intTiPos + 9900;

                if (this._dicGaenge.Contains(dicKey))
                {
                    // Course 0 is booked directly only after the zero key was pressed; a plain 0
                    // without isNullPressed falls through to the dialog.
                    if ((intTiPos == 0) && (isNullPressed))
                    {
                        this.ResetMengenEingabe();
                        this.WriteBonierungToCode("+", 1000,
                                                  String.Format("{0:D5}", dicKey),
                                                  this.aktTiPos, "0", 0);
                        return;

                    }

                    if (intTiPos != 0)
                    {
                        this.ResetMengenEingabe();
                        this.WriteBonierungToCode("+", 1000,
                                                  String.Format("{0:D5}", dicKey),
                                                  this.aktTiPos, "0", 0);
                        return;
                    }
                }
            }

            // Cancelling a course is offered only if the list is not empty, its last position is
            // not marked "J" in column 6, no position of the current table position is marked "J",
            // and that position is not in hashTiPos.
            bool bolCanStorno = false;
            if (this.lstPositionen.Items.Count > 0)
            {
                if (this.lstPositionen.Items[this.lstPositionen.Items.Count - 1].SubItems[6].Text != "J")
                    bolCanStorno = true;

                foreach (ListViewItem item in this.lstPositionen.Items)
                {
                    if (item.Tag.ToString() == this.aktTiPos) // wenn der allerletztig Eintrag schon storniert ist 
                    {
                        if (item.SubItems[6].Text == "J")  // wird der Gang entfernt
                        {
                            bolCanStorno = false;
                        }
                    }
                }

                if (this.hashTiPos.Count > 0)
                {
                    if (this.hashTiPos.Contains(this.aktTiPos)) //gerade in der Storno aktiv -> dann mit vorigen Gang vergleichen
                    {
                        bolCanStorno = false;
                    }
                }
            }


            // tmTg stays off while the modal course dialog is open.
            tmTg.Enabled = false;
            DboxGaenge frmGaenge = new DboxGaenge(_MKD, bolCanStorno);

            frmGaenge.ShowDialog();

            // Each handled result re-arms the lock timer when the lock is activated. Result 0 then
            // only logs, 1 books the chosen course article, and 2 books it with the storno flag
            // "1"; any other value books nothing.
            switch (frmGaenge.Retval)
            {
                case 0:
                    if (_MKD.KasseDaten.SchlossAktiviert)
                    {
                        _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
                    }
                    //tap off
                    WriteLog.WriteLogMaske("Maske->Code:  C");
                    break;
                case 1:
                    if (_MKD.KasseDaten.SchlossAktiviert)
                    {
                        _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
                    }
                    //new Gang Aufbuchen
                    WriteBonierungToCode("+", 1000, frmGaenge.Artikelnummer, this.aktTiPos, "0", 0);
                    break;
                case 2:
                    //Storno
                    if (_MKD.KasseDaten.SchlossAktiviert)
                    {
                        _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
                    }
                    WriteBonierungToCode("+", 1000, frmGaenge.Artikelnummer, this.aktTiPos, "1", 0);
                    break;
            }


            // && binds tighter than ||, so a positive Tischnachxminutenverlassen alone restarts
            // tmTg. Manuellanmeldennachxminutenverlassen does so only when the lock is off or
            // deactivated; e.g. values 5 and 0 restart the timer even with the lock active.
            if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 ||
                _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 &&
                (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated))
            {
                this.tmTg.Enabled = true;
                // Resetting vglDateTime starts the timeout from this moment.
                this.vglDateTime = DateTime.Now;
            }
        }
        #endregion

        #region Misc
        private void pnBeilKarte_Paint(object sender, PaintEventArgs e)
        {

        }


        private void DboxBonieren_ResizeEnd(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Releases the designer components only when called with disposing true, then lets the
        /// base form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
    }
}
