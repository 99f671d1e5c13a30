/*
 * Handles the handover of tables by opening a waiter dialog, choosing a handheld layout or a
 * normal layout from the global flag clsVariablen.isHandyModus. Each layout's dialog is kept in a
 * field so that a later CreateMask call, made while clsVariablen.isTischuebergabeMA is set, can
 * pass the register's current input to that already open dialog instead of opening a new one.
 */
using System;
using System.Windows.Forms;
using System.IO.Ports;

using StimulsoftNewLib = Stimulsoft.Report;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// klasse übernimmt das übergeben der tische
    /// </summary>
    public class clsDboxTischUebergabe : IKassePelrivexState
    {

        private PelrivexKasseDevice 					_mkd;	
		/// <summary>
		/// Normal-layout dialog; stays null until CreateMask opens one, and later calls in handover
		/// mode reach it through this field.
		/// </summary>
		private DboxBedienerTischUebergabe 			_bedtischueb;
		/// <summary>
		/// Handheld-layout dialog, filled and used the same way as the normal one.
		/// </summary>
		private DboxBedienerTischUebergabeH			_bedtischuebH;

        public clsDboxTischUebergabe(PelrivexKasseDevice mkd)
        {
            _mkd = mkd;
        }
        public void PowerOn(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
        public void PowerOff(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    // Without a handover in progress a new dialog is created and shown modally, so
                    // ShowDialog blocks this call until the dialog closes.
                    if (!clsVariablen.isTischuebergabeMA)
                    {
                        _bedtischuebH = new DboxBedienerTischUebergabeH(mkd);
                        _bedtischuebH.ShowDialog();
                    }
                    else
                    {
                        // During a handover the current KasseDaten.Daten goes to the open dialog's
                        // text field; if no handheld dialog was created yet, nothing happens.
                        if (_bedtischuebH != null) _bedtischuebH.SetFocusToTxtFeld(mkd.KasseDaten.Daten);
                    }
                }
                else
                {
                    if (!clsVariablen.isTischuebergabeMA)
                    {
                        _bedtischueb = new DboxBedienerTischUebergabe(mkd);
                        _bedtischueb.ShowDialog();
                    }
                    else
                    {
                        if (_bedtischueb != null) _bedtischueb.SetFocusToTxtFeld(mkd.KasseDaten.Daten);
                    }
                }
            }
            catch (Exception f)
            {
                // Errors are only logged and not rethrown, so the caller carries on as if the mask
                // was created.
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(f, "CreateMask", f.Message, "clsDboxTischUebergabe"));
            }
        }
        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
            // The message box is left entirely to the shared helper.
            clsHelpFunc.ShowMessageBox(mkd);
        }
        public void HandleMask2(PelrivexKasseDevice mkd)
        {
            throw new Exception("The method or operation is not implemented.");
        }
        public void HandleDaten(PelrivexKasseDevice mkd)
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
        public IKassePelrivexState ReturnState()
        {
            throw new Exception("The method or operation is not implemented.");
        }
    }
}
