/*
 * Shows the Zimmer dialog for a device. CreateMask opens either a new WPF frmZimmer built from the
 * device stored at construction, or a kept DboxZimmerH or DboxZimmer, based on
 * clsVariablen.isWpfForms and isHandyModus. The two request methods write either MSGBoxDaten or
 * "OK" with mkd.WS through KassePelrivexFilePCOM.WriteKasseFile. The data and message handlers do
 * nothing, and ReturnState keeps the device in this instance.
 */
using System;
using KassePelrivexBoniersystem.WPFForms;
using System.Windows.Forms.Integration;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// state pattern
    /// </summary>
    public class clsZimmerList : IKassePelrivexState
    {
        /// <summary>
        /// Device given at construction; the WPF branch of CreateMask uses this field instead of
        /// its argument.
        /// </summary>
        private PelrivexKasseDevice _MKD;
        private DboxZimmer _dboxZimmer;
        private DboxZimmerH _dboxZimmerH;

        public clsZimmerList(PelrivexKasseDevice mkd)
        {
            _MKD = mkd;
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
                // The WPF window is created fresh on each call and not kept;
                // EnableModelessKeyboardInterop lets it receive keyboard input when hosted next to
                // Windows Forms.
                if (clsVariablen.isWpfForms)
                {
                    frmZimmer fz = new frmZimmer(_MKD);
                    ElementHost.EnableModelessKeyboardInterop(fz);
                    fz.ShowDialog();
                }
                else
                {
                    if (clsVariablen.isHandyModus)
                    {
                        // The dialog is created once, and ShowDialog is called again on that same
                        // instance on every later call.
                        if (_dboxZimmerH == null)
                            _dboxZimmerH = new DboxZimmerH(mkd);
                        _dboxZimmerH.ShowDialog();
                    }
                    else
                    {
                        if (_dboxZimmer == null)
                            _dboxZimmer = new DboxZimmer(mkd);
                        _dboxZimmer.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged with the method and class name instead of reaching the
                // caller.
                WriteLog.OnLogFileEvent(new Object(), new LogFileArgs(ex, "CreateMask", ex.Message, "clsZimmerList"));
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
        }

        public void HandleMask2(PelrivexKasseDevice mkd)
        {
        }

        public IKassePelrivexState ReturnState()
        {
            // Returns this instance, so the device stays in this state.
            return this;
        }

        public void HandleDaten(PelrivexKasseDevice mkd)
        {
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
