/*
 * Implements the occupied-tables state. CreateMask shows a list of occupied tables, and the global
 * flags decide between the WPF window, the handheld dialog and the desktop dialog. A print flag,
 * global in WPF mode and on the previous dialog otherwise, decides whether a call opens a new
 * window. When the flag is set, the call only resets the flag, bringing the old dialog to the
 * front where one exists. Message-box and dialog-box requests are answered through
 * KassePelrivexFilePCOM and clsHelpFunc.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Integration;


namespace KassePelrivexBoniersystem
{
    public class clsBelegteTische : IKassePelrivexState
    {
        //Klassendeklarationen
        PelrivexKasseDevice _MKD;
        /// <summary>
        /// The last desktop and handheld dialogs, kept so their IsPrinted flag can be checked on
        /// the next CreateMask call.
        /// </summary>
        DboxBelegteTische belTische;
        DboxBelegteTischeH belTischeH;

        //Konstruktor
        public clsBelegteTische(PelrivexKasseDevice mkd)
        {
            _MKD = mkd;
        }

        //Methoden
        public void PowerOn(PelrivexKasseDevice mkd)
        {

        }

        public void PowerOff(PelrivexKasseDevice mkd)
        {
        }

        public void CreateMask(PelrivexKasseDevice mkd)
        {
            KassePelrivexBoniersystem.WPFForms.frmOpenTables frmTables = null;
            try
            {
                if (clsVariablen.isWpfForms)
                {
                    // In WPF mode the flag is global. If it is set, it is cleared and no window is
                    // shown for this call; otherwise a new window opens modally.
                    if (clsVariablen.openTablesPrinted)
                    {
                        clsVariablen.openTablesPrinted = false;
                    }
                    else
                    {
                        frmTables = new KassePelrivexBoniersystem.WPFForms.frmOpenTables(mkd);
                        ElementHost.EnableModelessKeyboardInterop(frmTables);
                        frmTables.ShowDialog();
                    }
                }
                else
                {
                    if (clsVariablen.isHandyModus)
                    {
                        if (this.belTischeH != null)
                        {
                            // After printing, the existing dialog is brought forward, its flag is
                            // cleared, and the method returns without showing a dialog. In every
                            // other case a fresh dialog replaces the old one and is shown modally.
                            if (this.belTischeH.IsPrinted)
                            {
                                this.belTischeH.BringToFront();
                                this.belTischeH.IsPrinted = false;
                                return;
                            }
                            else
                                this.belTischeH = new DboxBelegteTischeH(mkd);
                        }
                        else
                        {
                            this.belTischeH = new DboxBelegteTischeH(mkd);
                        }

                        belTischeH.ShowDialog();
                    }
                    else
                    {

                        // Same rule as the handheld branch, applied to the desktop dialog.
                        if (this.belTische != null)
                        {
                            if (this.belTische.IsPrinted)
                            {
                                this.belTische.BringToFront();
                                this.belTische.IsPrinted = false;
                                return;
                            }
                            else
                                this.belTische = new DboxBelegteTische(mkd);
                        }
                        else
                        {
                            this.belTische = new DboxBelegteTische(mkd);
                        }

                        belTische.ShowDialog();
                    }
                }
            }
            catch (System.Exception exp)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(exp, "CreateMask", exp.Message, "clsBelegteTische"));
            }
        }

        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            // Writes the stored message-box data to the device's WS.
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten, mkd.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            // A dialog-box request is always answered with "OK".
            KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
        }

        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
            // Display of the message box is handed to clsHelpFunc with the device.
            clsHelpFunc.ShowMessageBox(mkd);
        }

        public void HandleMask2(PelrivexKasseDevice mkd)
        {
            throw new System.Exception("The method or operation is not implemented.");
        }

        #region IKassePelrivexState Members


        public IKassePelrivexState ReturnState()
        {
            throw new System.Exception("The method or operation is not implemented.");
        }

        #endregion

        #region IKassePelrivexState Members


        /// <summary>
        /// No data commands are handled in this state.
        /// </summary>
        public void HandleDaten(PelrivexKasseDevice mkd)
        {

        }

        #endregion

        #region IKassePelrivexState Members


        public void HandleMask(PelrivexKasseDevice mkd)
        {
            throw new System.Exception("The method or operation is not implemented.");
        }

        #endregion

        #region IKassePelrivexState Members


        public void CloseMask(PelrivexKasseDevice mkd)
        {
            throw new System.Exception("The method or operation is not implemented.");
        }

        #endregion
    }
}
