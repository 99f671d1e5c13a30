/*
 * Handles commands for one state of the Pelrivex cash register device: it reads the command string
 * in mkd.KasseDaten.Daten and opens, prepares or refreshes the matching dialog.
 * clsVariablen.isHandyModus picks between two families of forms, the ones ending in H and the
 * others, and each family keeps its own cached instance. Address forms are reused while
 * isWindowShown is true and replaced by a new instance otherwise, so the DISP commands can prepare
 * a form that a later SETFOCUS command brings to the front or shows. Replies to the register go
 * through KassePelrivexFilePCOM.WriteKasseFile, and exceptions in the dialog paths are passed to
 * clsLogException.
 */
using System;
using System.Windows.Forms;
using KassePelrivexInterface;
using KassePelrivexBoniersystem.Forms;
using KassePelrivexBoniersystem;

namespace KassePelrivexBoniersystem
{
    public class clsRechnungsDruck : IKassePelrivexState
    {
        private PelrivexKasseDevice _MKD;
        private string sBetrag = string.Empty;
        private string betrag = string.Empty;
        /// <summary>
        /// Cached dialogs, one per mode: the fields ending in H are used only when isHandyModus is
        /// true. They live between HandleDaten calls so that later commands can act on the same
        /// window.
        /// </summary>
        frmShowAdresse2 adresse2 = null;
        frmShowAdresse2H adresse2H = null;

        frmShowAdresseGSVerkauf adressegs = null;
        frmShowAdresseGSVerkaufH adressegsH = null;

        frmShowAdresseGSVerkaufX3000 adressegsx3000 = null;
        frmShowAdresseGSVerkaufX3000H adressegsx3000H = null;

        /// <summary>
        /// Created on the first UMSATZ command and then reused; REFRESHUMSATZ and RETOURUMSATZ act
        /// on it only once it exists.
        /// </summary>
        DBoxGAUmsatz _umsatz = null;
        DBoxGAUmsatzH _umsatzH = null;

        public clsRechnungsDruck(PelrivexKasseDevice mkd)
        {
            _MKD = mkd;
        }

        #region IKassePelrivexState-Member

        public void PowerOn(PelrivexKasseDevice mkd)
        {
            
        }

        public void PowerOff(PelrivexKasseDevice mkd)
        {
        }

        /// <summary>
        /// Shows the invoice dialog modally, so the call returns only after it closes. Unlike
        /// HandleDaten, it builds a new dialog on every call rather than caching one, and it
        /// neither reads nor clears Daten.
        /// </summary>
        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    DboxRechnungH drh = new DboxRechnungH(mkd);
                    drh.ShowDialog();
                }
                else
                {
                    DboxRechnung dg = new DboxRechnung(mkd);
                    dg.ShowDialog();
                }
            }
            catch (Exception ex)
            {
               // The exception is handed to clsLogException along with the workstation and is not
               // rethrown.
               clsLogException logEX = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            // Sends the pending message-box data back to the register for workstation mkd.WS.
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten,mkd.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            // Answers a dialog-box request with the fixed reply "OK" for workstation mkd.WS.
            KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);    
        }

        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
        }

        #region IKassePelrivexState-Member

        /// <summary>
        /// STARTPROG makes the background mask the SQL handler's main form. Both STARTPROG and
        /// ENDEPROG then clear Daten and Daten2, so no command is left in KasseDaten; any other
        /// value is left untouched.
        /// </summary>
        public void HandleMask2(PelrivexKasseDevice mkd)
        {
            if (mkd.KasseDaten.Daten == "STARTPROG")
            {
                clsVariablen.SqlHandler.FormHauptmaske = (Form)clsVariablen.Hintergrundmaske;
                mkd.KasseDaten.Daten = string.Empty;
                mkd.KasseDaten.Daten2 = string.Empty;
            }
            if (mkd.KasseDaten.Daten == "ENDEPROG")
            {
                mkd.KasseDaten.Daten = string.Empty;
                mkd.KasseDaten.Daten2 = string.Empty;
            }
        }

        /// <summary>
        /// Each command is tested with its own if rather than else-if, so after a modal dialog
        /// returns, the later tests read Daten again. Unknown commands fall through without effect.
        /// </summary>
        public void HandleDaten(PelrivexKasseDevice mkd)
        {
            // Hier müssen die Boxen angeschrieben werden.
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    if (mkd.KasseDaten.Daten == "UMSATZ")
                    {
                        // The revenue dialog is built once per state object and shown again with
                        // ShowDialog on each later UMSATZ.
                        if (_umsatzH == null)
                            _umsatzH = new DBoxGAUmsatzH(mkd);
                        _umsatzH.ShowDialog();
                    }

                    if (mkd.KasseDaten.Daten == "REFRESHUMSATZ")
                    {                        
                        
                        // A refresh or return that arrives before any UMSATZ command is ignored,
                        // because the dialog is still null.
                        if (_umsatzH != null)
                        {
                            _umsatzH.FillListWithData(mkd.KasseDaten);
                        }
                    }

                    if (mkd.KasseDaten.Daten == "RETOURUMSATZ")
                    {
                        if (_umsatzH != null)
                        {
                            _umsatzH.Retour();
                        }
                    }
                }
                else
                {
                    if (mkd.KasseDaten.Daten == "UMSATZ")
                    {
                        if (_umsatz == null)
                            _umsatz = new DBoxGAUmsatz(mkd);
                        _umsatz.ShowDialog();
                    }

                    if (mkd.KasseDaten.Daten == "REFRESHUMSATZ")
                    {

                        if (_umsatz != null)
                        {
                            _umsatz.FillListWithData(mkd.KasseDaten);
                        }
                    }

                    if (mkd.KasseDaten.Daten == "RETOURUMSATZ")
                    {
                        if (_umsatz != null)
                        {
                            _umsatz.Retour();
                        }
                    }
                }
                
                if (clsVariablen.isHandyModus)
                {
                    if (mkd.KasseDaten.Daten == "ADRESSE")
                    {
                        // A cached form is replaced once it is no longer shown, so a closed window
                        // is never reshown. A form that is still shown is only brought to the
                        // front instead of opening a second modal dialog.
                        if (adresse2H == null)
                            adresse2H = new frmShowAdresse2H(mkd);
                        else if (!adresse2H.isWindowShown)
                            adresse2H = new frmShowAdresse2H(mkd);
                        if (adresse2H.isWindowShown)
                            adresse2H.BringToFront();
                        else
                            adresse2H.ShowDialog();
                    }

                    // The DISP and DISPSA variants only make sure a live form exists, without
                    // showing it; SETFOCUSADRESSE shows it later.
                    if (mkd.KasseDaten.Daten == "ADRESSEGADISP")
                    {
                        if (adresse2H == null)
                            adresse2H = new frmShowAdresse2H(mkd);
                        else if (!adresse2H.isWindowShown)
                            adresse2H = new frmShowAdresse2H(mkd);
                    }

                    if (mkd.KasseDaten.Daten == "ADRESSEGADISPSA")
                    {
                        if (adresse2H == null)
                            adresse2H = new frmShowAdresse2H(mkd);
                        else if (!adresse2H.isWindowShown)
                            adresse2H = new frmShowAdresse2H(mkd);
                    }
                }
                else
                {
                    if (mkd.KasseDaten.Daten == "ADRESSE")
                    {
                        if (adresse2 == null)
                            adresse2 = new frmShowAdresse2(mkd);
                        else if (!adresse2.isWindowShown)
                            adresse2 = new frmShowAdresse2(mkd);
                        if (adresse2.isWindowShown)
                            adresse2.BringToFront();
                        else
                            adresse2.ShowDialog();
                    }

                    if (mkd.KasseDaten.Daten == "ADRESSEGADISP")
                    {
                        if (adresse2 == null)
                            adresse2 = new frmShowAdresse2(mkd);
                        else if (!adresse2.isWindowShown)
                            adresse2 = new frmShowAdresse2(mkd);
                    }

                    if (mkd.KasseDaten.Daten == "ADRESSEGADISPSA")
                    {
                        if (adresse2 == null)
                            adresse2 = new frmShowAdresse2(mkd);
                        else if (!adresse2.isWindowShown)
                            adresse2 = new frmShowAdresse2(mkd);
                    }

                }
                // Same create-or-reuse rule as for ADRESSE, applied to the GSVerkaufX3000 forms of
                // the current mode.
                if (mkd.KasseDaten.Daten == "ADRESSE-GSVERKAUFX3000")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsx3000H == null)
                            adressegsx3000H = new frmShowAdresseGSVerkaufX3000H(mkd);
                        else if (!adressegsx3000H.isWindowShown)
                            adressegsx3000H = new frmShowAdresseGSVerkaufX3000H(mkd);

                        if (adressegsx3000H.isWindowShown)
                            adressegsx3000H.BringToFront();
                        if (adressegsx3000H.isWindowShown)                        
                            adressegsx3000H.BringToFront();
                        else
                            adressegsx3000H.ShowDialog();
                    }
                    else
                    {
                        if (adressegsx3000 == null)
                            adressegsx3000 = new frmShowAdresseGSVerkaufX3000(mkd);
                        else if (!adressegsx3000.isWindowShown)
                            adressegsx3000 = new frmShowAdresseGSVerkaufX3000(mkd);

                        if (adressegsx3000.isWindowShown)
                            adressegsx3000.BringToFront();
                        if (adressegsx3000.isWindowShown)                        
                            adressegsx3000.BringToFront();
                        else
                            adressegsx3000.ShowDialog();
                    }
                }

                // Prepares the X3000 form for a later SETFOCUSADRESSEGSVKX3000 without showing it.
                if (mkd.KasseDaten.Daten == "ADRESSEGADISP-GSVERKAUFX3000")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsx3000H == null)
                            adressegsx3000H = new frmShowAdresseGSVerkaufX3000H(mkd);
                        else if (!adressegsx3000H.isWindowShown)
                            adressegsx3000H = new frmShowAdresseGSVerkaufX3000H(mkd);
                    }
                    else
                    {
                        if (adressegsx3000 == null)
                            adressegsx3000 = new frmShowAdresseGSVerkaufX3000(mkd);
                        else if (!adressegsx3000.isWindowShown)
                            adressegsx3000 = new frmShowAdresseGSVerkaufX3000(mkd);
                    }
                }

                if (mkd.KasseDaten.Daten == "ADRESSEGADISPSA-GSVERKAUFX3000")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsx3000H == null)
                            adressegsx3000H = new frmShowAdresseGSVerkaufX3000H(mkd);
                        else if (!adressegsx3000H.isWindowShown)
                            adressegsx3000H = new frmShowAdresseGSVerkaufX3000H(mkd);
                    }
                    else
                    {
                        if (adressegsx3000 == null)
                            adressegsx3000 = new frmShowAdresseGSVerkaufX3000(mkd);
                        else if (!adressegsx3000.isWindowShown)
                            adressegsx3000 = new frmShowAdresseGSVerkaufX3000(mkd);
                    }
                }

                // Uses the cached form directly, so an ADRESSE or DISP command for the same form
                // must have run first. Otherwise the null reference throws and is only logged by
                // the catch below.
                if (mkd.KasseDaten.Daten == "SETFOCUSADRESSEGSVKX3000")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsx3000H.isWindowShown)
                            adressegsx3000H.BringToFront();
                        else
                            adressegsx3000H.ShowDialog();
                    }
                    else
                    {
                        if (adressegsx3000.isWindowShown)
                            adressegsx3000.BringToFront();
                        else
                            adressegsx3000.ShowDialog();
                    }

                }
                // The GSVerkauf forms follow the same pattern as the X3000 forms above:
                // ADRESSE-GSVERKAUF creates or reuses the form and shows it, the two DISP commands
                // only prepare it, and SETFOCUSADRESSEGSVK shows it.
                if (mkd.KasseDaten.Daten == "ADRESSE-GSVERKAUF")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsH == null)
                            adressegsH = new frmShowAdresseGSVerkaufH(mkd);
                        else if (!adressegsH.isWindowShown)
                            adressegsH = new frmShowAdresseGSVerkaufH(mkd);

                        if (adressegsH.isWindowShown)
                            adressegsH.BringToFront();
                        if (adressegsH.isWindowShown)
                            adressegsH.BringToFront();
                        else
                            adressegsH.ShowDialog();
                    }
                    else
                    {
                        if (adressegs == null)
                            adressegs = new frmShowAdresseGSVerkauf(mkd);
                        else if (!adressegs.isWindowShown)
                            adressegs = new frmShowAdresseGSVerkauf(mkd);

                        if (adressegs.isWindowShown)
                            adressegs.BringToFront();
                        if (adressegs.isWindowShown)
                            adressegs.BringToFront();
                        else
                            adressegs.ShowDialog();
                    }
                }

                if (mkd.KasseDaten.Daten == "ADRESSEGADISP-GSVERKAUF")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsH == null)
                            adressegsH = new frmShowAdresseGSVerkaufH(mkd);
                        else if (!adressegsH.isWindowShown)
                            adressegsH = new frmShowAdresseGSVerkaufH(mkd);
                    }
                    else
                    {
                        if (adressegs == null)
                            adressegs = new frmShowAdresseGSVerkauf(mkd);
                        else if (!adressegs.isWindowShown)
                            adressegs = new frmShowAdresseGSVerkauf(mkd);

                    }
                }

                if (mkd.KasseDaten.Daten == "ADRESSEGADISPSA-GSVERKAUF")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsH == null)
                            adressegsH = new frmShowAdresseGSVerkaufH(mkd);
                        else if (!adressegsH.isWindowShown)
                            adressegsH = new frmShowAdresseGSVerkaufH(mkd);
                    }
                    else
                    {
                        if (adressegs == null)
                            adressegs = new frmShowAdresseGSVerkauf(mkd);
                        else if (!adressegs.isWindowShown)
                            adressegs = new frmShowAdresseGSVerkauf(mkd);
                    }

                }

                // Needs adressegs or adressegsH from an earlier GSVERKAUF command in the same
                // mode.
                if (mkd.KasseDaten.Daten == "SETFOCUSADRESSEGSVK")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adressegsH.isWindowShown)
                            adressegsH.BringToFront();
                        else
                            adressegsH.ShowDialog();
                    }
                    else
                    {
                        if (adressegs.isWindowShown)
                            adressegs.BringToFront();
                        else
                            adressegs.ShowDialog();
                    }

                }

                // Needs adresse2 or adresse2H from an earlier ADRESSE, ADRESSEGADISP or
                // ADRESSEGADISPSA command. If isHandyModus changed in between, the other mode's
                // field may still be null.
                if (mkd.KasseDaten.Daten == "SETFOCUSADRESSE")
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (adresse2H.isWindowShown)
                            adresse2H.BringToFront();
                        else
                            adresse2H.ShowDialog();
                    }
                    else
                    {
                        if (adresse2.isWindowShown)
                            adresse2.BringToFront();
                        else
                            adresse2.ShowDialog();
                    }

                }

                // The HKS dialog is not cached: each command builds and shows a new modal
                // instance, in either mode.
                if (mkd.KasseDaten.Daten == "HKS")
                {
                    frmShowDboxHks dg = new frmShowDboxHks(mkd);
                    dg.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                // Logs the failure with the workstation; the command in Daten is not cleared here.
                clsLogException logEx = new clsLogException(ex,clsVariablen.Workstation);
            }
        }

        #endregion

        /// <summary>
        /// ReturnState, HandleMask and CloseMask throw on every call, so callers must not invoke
        /// them on this state.
        /// </summary>
        public IKassePelrivexState ReturnState()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void HandleMask(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void CloseMask(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
        #endregion
    }
}
