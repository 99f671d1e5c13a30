/*
 * Shows the return dialog for the cash register when this state's mask is created, picking the H
 * form when clsVariablen.isHandyModus is set and the other form otherwise. The command data in
 * mkd.KasseDaten is cleared once the dialog closes. The remaining handlers do nothing, reply to
 * the register, or throw.
 */
using System;
using System.Windows.Forms;
using KassePelrivexInterface;

namespace KassePelrivexBoniersystem
{
    public class clsRetrZi : IKassePelrivexState
    {
        PelrivexKasseDevice _MKD;
        string retr = string.Empty;

        public clsRetrZi(PelrivexKasseDevice mkd)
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
        /// A Daten value of "RETRZI" selects the constructor with true as its second argument; any
        /// other value uses the one-argument constructor. Example: Daten "RETRZI" outside Handy
        /// mode opens frmShowDboxRetr(mkd, true).
        /// </summary>
        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    if (mkd.KasseDaten.Daten == "RETRZI")
                    {
                        KassePelrivexBoniersystem.Forms.frmShowDboxRetrH dg = new KassePelrivexBoniersystem.Forms.frmShowDboxRetrH(mkd,true);
                        dg.ShowDialog();
                    }
                    else
                    {
                        KassePelrivexBoniersystem.Forms.frmShowDboxRetrH dg = new KassePelrivexBoniersystem.Forms.frmShowDboxRetrH(mkd);
                        dg.ShowDialog();
                    }
                }
                else
                {
                    if (mkd.KasseDaten.Daten == "RETRZI")
                    {
                        KassePelrivexBoniersystem.Forms.frmShowDboxRetr dg = new KassePelrivexBoniersystem.Forms.frmShowDboxRetr(mkd,true);
                        dg.ShowDialog();
                    }
                    else
                    {
                        KassePelrivexBoniersystem.Forms.frmShowDboxRetr dg = new KassePelrivexBoniersystem.Forms.frmShowDboxRetr(mkd);
                        dg.ShowDialog();
                    }
                }
                // Runs only after the modal dialog closes. If the dialog throws, the catch skips
                // this step and Daten keeps its value.
                mkd.KasseDaten.Daten = string.Empty;
                mkd.KasseDaten.Daten2 = string.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "CreateMask", ex.Message, "clsReRetrZi"));
            }
        }

        /// <summary>
        /// Same replies as clsRechnungsDruck: the message-box data for an MBOX request and "OK" for
        /// a DBOX request, both for workstation mkd.WS.
        /// </summary>
        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten,mkd.WS);
        }

        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
        }

        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
        }

        #endregion

        #region IKassePelrivexState-Member

        public void HandleMask2(PelrivexKasseDevice mkd)
        {
           
        }

        public void HandleDaten(PelrivexKasseDevice mkd)
        {
        }

        
        #endregion

        #region IKassePelrivexState-Member


        public IKassePelrivexState ReturnState()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Does nothing here, whereas ReturnState and CloseMask throw on any call.
        /// </summary>
        public void HandleMask(PelrivexKasseDevice mkd)
        {
        }

        #endregion

        #region IKassePelrivexState-Member


        public void CloseMask(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #endregion
    }
}
