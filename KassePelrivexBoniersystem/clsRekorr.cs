/*
 * Runs the receipt-correction state of the cash-register device, choosing a handheld or desktop
 * variant of each dialog by reading clsVariablen.isHandyModus at every call. CreateMask builds one
 * dialog, acknowledges the backend with "OK" through the kasse file for workstation mkd.WS, and
 * shows it modally, keeping the instance in one of four fields. HandleMask2 and HandleDaten then
 * read a command from mkd.KasseDaten.Daten, with any argument in Daten2, call the matching method
 * on the stored dialog, and blank both fields. Each branch reads only the field of its own mode,
 * and only CreateMask fills those fields, so the mode flag is expected to match the one CreateMask
 * saw.
 */
using System;
using System.Windows.Forms;
using KassePelrivexInterface;
using KassePelrivexBoniersystem.Forms;
using KassePelrivexBoniersystem;
using System.Windows;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// State handler for receipt correction: CreateMask opens either the WEDISPR dialog or the
    /// correction dialog and HandleDaten forwards backend commands to the open correction dialog.
    /// </summary>
    public class clsRekorr : IKassePelrivexState
    {
        PelrivexKasseDevice _MKD;
        /// <summary>
        /// Desktop correction dialog. CreateMask sets it when Daten is not "WEDISPR" and handheld
        /// mode is off; HandleDaten and HandleMask2 use it in desktop mode, and it stays null until
        /// then.
        /// </summary>
        DBoxRekorr _rekorr = null;
        /// <summary>
        /// Handheld counterpart of _rekorr, set by CreateMask and used by HandleDaten and
        /// HandleMask2 only when isHandyModus is true.
        /// </summary>
        DBoxRekorrH _rekorrH = null;

        /// <summary>
        /// WEDISPR dialogs for desktop and handheld mode; HandleMask2 sends WEDISPR list data and
        /// WEDISPRRETOUR to whichever matches the current mode.
        /// </summary>
        DBoxWedispR _wedispr = null;
        DBoxWedispRH _wedisprH = null;
        public clsRekorr(PelrivexKasseDevice mkd)
        {
            _MKD = mkd;
        }

        #region IKassePelrivexState-Member

        /// <summary>
        /// Powering on or off has no effect in this state.
        /// </summary>
        public void PowerOn(PelrivexKasseDevice mkd)
        {
        }

        public void PowerOff(PelrivexKasseDevice mkd)
        {
        }

        /// <summary>
        /// "OK" is written before ShowDialog because the modal call blocks until the dialog closes,
        /// and the backend must be acknowledged while the dialog is open.
        /// </summary>
        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                // The string == comparison is exact and case-sensitive, so only "WEDISPR" opens
                // the WEDISPR dialog; any other value, including empty or null, opens the
                // correction dialog.
                if (mkd.KasseDaten.Daten == "WEDISPR")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        _wedisprH = new DBoxWedispRH(mkd);
                        KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
                        _wedisprH.ShowDialog();
                        // Runs only after the modal dialog has closed.
                        _wedisprH.BringToFront();
                    }
                    else
                    {
                        _wedispr = new DBoxWedispR(mkd);
                        KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
                        _wedispr.ShowDialog();
                        _wedispr.BringToFront();
                    }
                }
                else
                {
                    if (clsVariablen.isHandyModus)
                    {
                        _rekorrH = new DBoxRekorrH(mkd);
                        KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
                        _rekorrH.ShowDialog();
                        _rekorrH.BringToFront();
                    }
                    else
                    {
                        _rekorr = new DBoxRekorr(mkd);
                        KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
                        _rekorr.ShowDialog();
                        _rekorr.BringToFront();
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions from building or showing a dialog are logged with method and class
                // name and not passed on; if the failure comes after construction, the field still
                // holds the new dialog.
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "CreateMask", ex.Message, "clsRekorr"));
            }
        }

        /// <summary>
        /// Returns the message-box data from MSGBoxDaten unchanged to the kasse file of this
        /// workstation, the same channel CreateMask uses for its "OK".
        /// </summary>
        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten,mkd.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Shows the backend's message box through the shared helper.
        /// </summary>
        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
            clsHelpFunc.ShowMessageBox(mkd);
        }

        #endregion

        #region IKassePelrivexState-Member

        /// <summary>
        /// STARTPROG and ENDEPROG are forwarded only when a correction dialog exists; without one
        /// they stay in Daten.
        /// </summary>
        public void HandleMask2(PelrivexKasseDevice mkd)
        {
            // The tests below are separate ifs, not else-if, but every match blanks Daten, so one
            // call runs at most one command: with Daten "STARTPROG", StartProg runs, Daten becomes
            // empty, and the ENDEPROG, WEDISPR and WEDISPRRETOUR tests all see an empty string.
            if (clsVariablen.isHandyModus)
            {
                if (_rekorrH != null)
                {
                    if (mkd.KasseDaten.Daten == "STARTPROG")
                    {
                        // Daten2 carries the argument for StartProg and EndeProg; it is read
                        // before both fields are blanked.
                        _rekorrH.StartProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                    if (mkd.KasseDaten.Daten == "ENDEPROG")
                    {
                        _rekorrH.EndeProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                }
                // WEDISPR commands use the handheld _wedisprH field that CreateMask fills in
                // handheld mode.
                if (mkd.KasseDaten.Daten == "WEDISPR")
                {
                    // The whole KasseDaten object is handed over before Daten and Daten2 are set
                    // to empty, so the dialog receives the command and its data intact.
                    _wedisprH.FillListWithData(mkd.KasseDaten);
                    mkd.KasseDaten.Daten = string.Empty;
                    mkd.KasseDaten.Daten2 = string.Empty;
                }
                if (mkd.KasseDaten.Daten == "WEDISPRRETOUR")
                {
                    _wedisprH.Retour();   
                    mkd.KasseDaten.Daten = string.Empty;
                    mkd.KasseDaten.Daten2 = string.Empty;
                }
            }
            else
            {
                // Desktop branch with the same steps and order as the handheld one, using _rekorr
                // and _wedispr.
                if (_rekorr != null)
                {
                    if (mkd.KasseDaten.Daten == "STARTPROG")
                    {
                        _rekorr.StartProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                    if (mkd.KasseDaten.Daten == "ENDEPROG")
                    {
                        _rekorr.EndeProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                }
                if (mkd.KasseDaten.Daten == "WEDISPR")
                {
                    _wedispr.FillListWithData(mkd.KasseDaten);
                    mkd.KasseDaten.Daten = string.Empty;
                    mkd.KasseDaten.Daten2 = string.Empty;
                }
                if (mkd.KasseDaten.Daten == "WEDISPRRETOUR")
                {
                    _wedispr.Retour();
                    mkd.KasseDaten.Daten = string.Empty;
                    mkd.KasseDaten.Daten2 = string.Empty;
                }
            }
        }

        /// <summary>
        /// Assumes CreateMask already created the correction dialog for the current layout;
        /// commands are matched in order and anything unknown is treated as list data.
        /// </summary>
        public void HandleDaten(PelrivexKasseDevice mkd)
        {
            // The else-if chain runs exactly one branch per call; GAKURZ and ZAART are the only
            // dialog commands that take Daten2 as an argument, and the rest ignore it.
            if(clsVariablen.isHandyModus)
            {
                if (mkd.KasseDaten.Daten == "SHOWDBOXZDAT")
                {
                    _rekorrH.ShowDboxZDat();
                }
                else if (mkd.KasseDaten.Daten == "SETFOCUSADRESSE")
                {
                    _rekorrH.SetFocusAdresse();
                }
                else if (mkd.KasseDaten.Daten == "REFRESHADRESSE")
                {
                    _rekorrH.RefreshDBoxAdresse();
                }
                else if (mkd.KasseDaten.Daten == "GAKURZ")
                {
                    // Daten2 holds the value the dialog uses to refresh the field shown for
                    // GAKURZ.
                    _rekorrH.RefreshGaKurz(mkd.KasseDaten.Daten2);
                }
                else if (mkd.KasseDaten.Daten == "ADRESSE")
                {
                    _rekorrH.ShowAdresseDialog();
                }
                else if (mkd.KasseDaten.Daten == "BILDSCHIRM")
                {
                    // An empty Daten2 sends output through the Crystal path; otherwise Daten2 is
                    // passed to the Stimulsoft output.
                    if (string.IsNullOrEmpty(mkd.KasseDaten.Daten2))
                    {
                        clsCrwOutPutToWindows.OutPutToWindows(mkd.WS);
                    }
                    else
                    {
                        clsStimulsoftOutPutToWindows.OutPutToWindows(mkd.WS,mkd.KasseDaten.Daten2);
                    }
                }
                else if (mkd.KasseDaten.Daten == "SHOWZADISP")
                {
                    _rekorrH.ShowDboxZaDisp();
                }
                else if (mkd.KasseDaten.Daten == "ZAART")
                {
                    _rekorrH.RefreshZaart(mkd.KasseDaten.Daten2);
                }
                else if (mkd.KasseDaten.Daten == "RETOURDAT")
                {
                    _rekorrH.RetourDat();
                }
                else
                {
                    // Unrecognised commands carry list rows; the dialog is shown modally only if
                    // it is not already visible, so repeated data refreshes the open list instead
                    // of nesting dialogs.
                    _rekorrH.FillListWithData(mkd.KasseDaten);
                    if (!_rekorrH.isShown)
                    {
                        // ShowDialog blocks until the dialog closes, so the blanking of Daten and
                        // Daten2 at the end of this method waits until then.
                        _rekorrH.ShowDialog();
                    }
                }
            }
            else
            {
                // Desktop chain, command for command the same as the handheld one, but on _rekorr.
                if (mkd.KasseDaten.Daten == "SHOWDBOXZDAT")
                {
                    _rekorr.ShowDboxZDat();
                }
                else if (mkd.KasseDaten.Daten == "SETFOCUSADRESSE")
                {
                    _rekorr.SetFocusAdresse();
                }
                else if (mkd.KasseDaten.Daten == "REFRESHADRESSE")
                {
                    _rekorr.RefreshDBoxAdresse();
                }
                else if (mkd.KasseDaten.Daten == "GAKURZ")
                {
                    _rekorr.RefreshGaKurz(mkd.KasseDaten.Daten2);
                }
                else if (mkd.KasseDaten.Daten == "ADRESSE")
                {
                    _rekorr.ShowAdresseDialog();
                }
                else if (mkd.KasseDaten.Daten == "BILDSCHIRM")
                {
                    if (string.IsNullOrEmpty(mkd.KasseDaten.Daten2))
                    {
                        clsCrwOutPutToWindows.OutPutToWindows(mkd.WS);
                    }
                    else
                    {
                        clsStimulsoftOutPutToWindows.OutPutToWindows(mkd.WS,mkd.KasseDaten.Daten2);
                    }
                }
                else if (mkd.KasseDaten.Daten == "SHOWZADISP")
                {
                    _rekorr.ShowDboxZaDisp();
                }
                else if (mkd.KasseDaten.Daten == "ZAART")
                {
                    _rekorr.RefreshZaart(mkd.KasseDaten.Daten2);
                }
                else if (mkd.KasseDaten.Daten == "RETOURDAT")
                {
                    _rekorr.RetourDat();
                }
                else
                {
                    _rekorr.FillListWithData(mkd.KasseDaten);
                    if (!_rekorr.isShown)
                    {
                        // As in handheld mode, this blocks until _rekorr closes, which delays the
                        // blanking below.
                        _rekorr.ShowDialog();
                    }
                }
            }
            // Clearing both fields consumes the command so it is not handled twice.
            mkd.KasseDaten.Daten = string.Empty;
            mkd.KasseDaten.Daten2 = string.Empty;
        }

        
        #endregion

        #region IKassePelrivexState-Member


        /// <summary>
        /// Returns the same instance, so a caller that takes the result as the next state keeps
        /// this object together with its dialog fields.
        /// </summary>
        public IKassePelrivexState ReturnState()
        {
            return this;
        }

        /// <summary>
        /// The title mask is a throwaway modal dialog; nothing keeps a reference to it.
        /// </summary>
        public void HandleMask(PelrivexKasseDevice mkd)
        {
            // Picks the handheld or desktop title dialog by the same flag as the other methods;
            // ShowDialog blocks until it closes, and because it is kept only in a local,
            // HandleDaten and HandleMask2 cannot reach it.
            if (clsVariablen.isHandyModus)
            {
                DboxTiRekorrH dg = new DboxTiRekorrH(mkd);
                dg.ShowDialog();
            }
            else
            {
                DboxTiRekorr dg = new DboxTiRekorr(mkd);
                dg.ShowDialog();
            }
        }

        public void CloseMask(PelrivexKasseDevice OD)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #endregion
    }
}
