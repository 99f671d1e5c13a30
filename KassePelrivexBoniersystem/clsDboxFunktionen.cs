/*
 * Shows the functions dialog for a device. CreateMask chooses between a new WPF frmFunktionen, a
 * handheld DboxFunktionenH and a desktop DboxFunktionen, based on the global flags
 * clsVariablen.isWpfForms and isHandyModus. The two WinForms dialogs are kept in fields, so later
 * calls reuse an open dialog instead of opening a second one. HandleMask2 and HandleDaten read a
 * command from mkd.KasseDaten.Daten, with its argument in Daten2 or KasseList, and pass it to the
 * kept dialog for the current mode. The WPF window is never stored, so those later calls never
 * reach it.
 */
using System;
using KassePelrivexBoniersystem.WPFForms;
using System.Windows.Forms.Integration;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// state pattern
    /// </summary>
    public class clsDboxFunktionen : IKassePelrivexState
    {
        /// <summary>
        /// Device given at construction; only the WPF branch of CreateMask builds its window from
        /// this field rather than from the argument.
        /// </summary>
        private PelrivexKasseDevice _mkd;
        /// <summary>
        /// Desktop functions dialog, kept between calls so CreateMask, HandleMask2 and HandleDaten
        /// all act on one instance; null until CreateMask first runs in desktop mode.
        /// </summary>
        private DboxFunktionen _frmFunkt;
        /// <summary>
        /// Handheld counterpart of _frmFunkt, used while clsVariablen.isHandyModus is set.
        /// </summary>
        private DboxFunktionenH _frmFunktH;

        public clsDboxFunktionen(PelrivexKasseDevice mkd)
        {
            _mkd = mkd;
        }

        private void CreateFunktionenMaske(PelrivexKasseDevice mkd)
        {
            try
            {
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new Object(), new LogFileArgs(ex, "CreateFunktionenMaske", ex.Message, "clsDBoxFunktionen"));
            }
        }

        public void PowerOn(PelrivexKasseDevice mkd)
        {
        }

        public void PowerOff(PelrivexKasseDevice mkd)
        {
        }

        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                // EnableModelessKeyboardInterop lets the WPF window get keyboard input correctly
                // when it is hosted next to Windows Forms; ShowDialog then blocks until the window
                // is closed.
                if (clsVariablen.isWpfForms)
                {
                    frmFunktionen fmf = new frmFunktionen(_mkd);
                    ElementHost.EnableModelessKeyboardInterop(fmf);
                    fmf.ShowDialog();
                }
                else
                {
                    if (clsVariablen.isHandyModus)
                    {
                        // First call in handheld mode: create the dialog and show it modally.
                        if (_frmFunktH == null)
                        {
                            _frmFunktH = new DboxFunktionenH(mkd);
                            _frmFunktH.ShowDialog();
                        }
                        else
                        {
                            // If the kept dialog reports IsClosed, a new instance replaces it and
                            // is shown. Otherwise the dialog is still open and is not shown a
                            // second time.
                            if (_frmFunktH.IsClosed) // muss neu geöffnet werden
                            {
                                _frmFunktH = new DboxFunktionenH(mkd);
                                _frmFunktH.ShowDialog();
                            }
                            else
                            {
                                // An open dialog that is waiting on IsBonst only has its bon
                                // status reset to an empty string.
                                if (_frmFunktH.IsBonst) // Bon soll gedruckt werden
                                {
                                    _frmFunktH.SetBonstatus(string.Empty);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Desktop mode repeats the same create, reopen or reset steps on
                        // _frmFunkt.
                        if (_frmFunkt == null)
                        {
                            _frmFunkt = new DboxFunktionen(mkd);
                            _frmFunkt.ShowDialog();
                        }
                        else
                        {
                            if (_frmFunkt.IsClosed) // muss neu geöffnet werden
                            {
                                _frmFunkt = new DboxFunktionen(mkd);
                                _frmFunkt.ShowDialog();
                            }
                            else
                            {
                                if (_frmFunkt.IsBonst) // Bon soll gedruckt werden
                                {
                                    _frmFunkt.SetBonstatus(string.Empty);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure while opening the dialog is logged with the method and class name
                // and does not reach the caller.
                WriteLog.OnLogFileEvent(new Object(), new LogFileArgs(ex, "CreateMask", ex.Message, "clsDboxFunktionen"));
            }
        }

        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten, mkd.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
        }

        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
            // Shows the message box through clsHelpFunc, passing the whole device.
            clsHelpFunc.ShowMessageBox(mkd);
        }

        public void HandleMask2(PelrivexKasseDevice mkd)
        {
            // Handles only STARTPROG and ENDEPROG, with Daten2 as the argument. Both fields are
            // cleared afterwards, so a later call does not run the same command again. If no
            // dialog was created for the current mode, nothing happens and Daten and Daten2 stay
            // as they are.
            if (clsVariablen.isHandyModus)
            {
                if (_frmFunktH != null)
                {
                    if (mkd.KasseDaten.Daten == "STARTPROG")
                    {
                        _frmFunktH.StartProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                    // Daten is checked again after the STARTPROG branch may have cleared it, so
                    // one call runs at most one of the two commands.
                    if (mkd.KasseDaten.Daten == "ENDEPROG")
                    {
                        _frmFunktH.EndeProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                }
            }
            else
            {
                if (_frmFunkt != null)
                {
                    if (mkd.KasseDaten.Daten == "STARTPROG")
                    {
                        _frmFunkt.StartProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                    if (mkd.KasseDaten.Daten == "ENDEPROG")
                    {
                        _frmFunkt.EndeProg(mkd.KasseDaten.Daten2);
                        mkd.KasseDaten.Daten = string.Empty;
                        mkd.KasseDaten.Daten2 = string.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Chooses an action from Daten. BONSTATUS passes Daten2 to SetBonstatus. ZLDISP passes
        /// KasseList to fill the payment-type list, and ZLDISPSTRING passes KasseList plus the
        /// device. SHOWMESSAGE opens a modal message dialog. Unlike HandleMask2, this method leaves
        /// Daten and Daten2 set. The first three commands expect CreateMask to have already created
        /// the kept dialog for the current mode.
        /// </summary>
        public void HandleDaten(PelrivexKasseDevice mkd)
        {
            if (clsVariablen.isHandyModus)
            {
                if (mkd.KasseDaten.Daten == "BONSTATUS") //BONSTATUS
                {
                    _frmFunktH.SetBonstatus(mkd.KasseDaten.Daten2);
                }
                if (mkd.KasseDaten.Daten == "ZLDISP") //Liste der Zahlungsarten
                {
                    _frmFunktH.FillZldipsWithData(mkd.KasseDaten.KasseList);
                }
                if (mkd.KasseDaten.Daten == "ZLDISPSTRING")
                {
                    _frmFunktH.FillZldipsWithDataString(mkd.KasseDaten.KasseList, mkd);
                }
                if (mkd.KasseDaten.Daten == "SHOWMESSAGE")
                {
                    // A new message dialog is created for each SHOWMESSAGE and is not kept.
                    DboxMessageSendenH msg = new DboxMessageSendenH(mkd);
                    msg.ShowDialog();
                }
            }
            else
            {
                if (mkd.KasseDaten.Daten == "BONSTATUS") //BONSTATUS
                {
                    _frmFunkt.SetBonstatus(mkd.KasseDaten.Daten2);
                }
                if (mkd.KasseDaten.Daten == "ZLDISP") //Liste der Zahlungsarten
                {
                    _frmFunkt.FillZldipsWithData(mkd.KasseDaten.KasseList);
                }
                if (mkd.KasseDaten.Daten == "ZLDISPSTRING")
                {
                    _frmFunkt.FillZldipsWithDataString(mkd.KasseDaten.KasseList, mkd);
                }
                if (mkd.KasseDaten.Daten == "SHOWMESSAGE")
                {
                    DboxMessageSenden msg = new DboxMessageSenden(mkd);
                    msg.ShowDialog();
                }
            }
        }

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
    }
}
