/*
 * Implements the device state interface for one dialog state in which most steps are empty or not
 * handled. The device passed at construction is stored in _OD, but the methods use the OD argument
 * they receive. Both request methods hand a reply string and OD.WS to
 * KassePelrivexFilePCOM.WriteKasseFile.
 */
using System;

namespace KassePelrivexBoniersystem
{
    public class clsDboxBeilagen : IKassePelrivexState
    {
        /// <summary>
        /// Set once by the constructor; no method shown reads it.
        /// </summary>
        private PelrivexKasseDevice _OD;

        public clsDboxBeilagen(PelrivexKasseDevice OD)
        {
            _OD = OD;
        }

        /// <summary>
        /// Power changes need no action in this state.
        /// </summary>
        public void PowerOn(PelrivexKasseDevice OD)
        {
        }

        public void PowerOff(PelrivexKasseDevice OD)
        {
        }

        public void CreateMask(PelrivexKasseDevice OD)
        {
            try
            {
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new Object(), new LogFileArgs(ex, "CreateMask", ex.Message, "clsDboxBeilagen"));
            }
        }

        public void KasseAnforderungMBOX(PelrivexKasseDevice OD)
        {
            // Replies to a message-box request with the device's current MSGBoxDaten.
            KassePelrivexFilePCOM.WriteKasseFile(OD.KasseDaten.MSGBoxDaten, OD.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice OD)
        {
            // Replies to a dialog-box request with the fixed string "OK" rather than any data from
            // the device.
            KassePelrivexFilePCOM.WriteKasseFile("OK", OD.WS);
        }

        public void KasseSetMBOX(PelrivexKasseDevice OD)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void HandleMask2(PelrivexKasseDevice OD)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public IKassePelrivexState ReturnState()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void HandleDaten(PelrivexKasseDevice OD)
        {
            try
            {
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new Object(), new LogFileArgs(ex, "HandleDaten", ex.Message, "clsDboxBeilagen"));
            }
        }

        public void HandleMask(PelrivexKasseDevice OD)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void CloseMask(PelrivexKasseDevice OD)
        {
            throw new Exception("The method or operation is not implemented.");
        }
    }
}
