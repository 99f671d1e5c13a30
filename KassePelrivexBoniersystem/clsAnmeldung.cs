/*
 * Implements the login state of the register. When the mask is created, it first closes any open
 * booking window. If the pending data is "CHEF", it shows a manager login dialog. Otherwise it
 * builds login data from the device's stored settings and shows either a key-lock dialog or a
 * code-entry dialog. The global flags for WPF forms and handheld mode pick the dialog class, and
 * dialog instances stay in fields so later calls can reuse them or skip showing them once through
 * their noLoad flag. HandleDaten fills the manager dialog for the current mode, so CreateMask must
 * have created that dialog first.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Threading;
using System.Windows.Forms.Integration;
using Microsoft.Win32;
using System.Security.AccessControl;


namespace KassePelrivexBoniersystem
{
    public class clsAnmeldung : IKassePelrivexState
    {
        //Klassendeklarationen
        private PelrivexKasseDevice _mkd;
        /// <summary>
        /// Code-entry dialogs for desktop and handheld mode, created on demand in CreateMask and
        /// kept so KasseSetMBOX can reach the current one.
        /// </summary>
        private DBoxCode DBoxCode;
        private DBoxCodeH DBoxCodeH;
        /// <summary>
        /// Key-lock dialog, rebuilt whenever it is null or has been disposed.
        /// </summary>
        private DboxSchluessel dboxSchluessel;
        /// <summary>
        /// Manager dialogs for desktop and handheld mode; HandleDaten writes into the one that
        /// matches the current mode.
        /// </summary>
        private DBoxCodeChef dboxchef;
        private DBoxCodeChefH dboxchefH;
        /// <summary>
        /// WPF manager login window, created once and afterwards only made visible again or
        /// skipped.
        /// </summary>
        private WPFForms.frmAnmeldungChef _wpfChefLogin = null;

        //Konstruktor
        public clsAnmeldung(PelrivexKasseDevice mkd)
        {
            // Only the device is stored here; every dialog is created later inside CreateMask.
            _mkd = mkd;
            this.DBoxCode = null;
            this.DBoxCodeH = null; 
        }

        //Methoden
        public void PowerOn(PelrivexKasseDevice mkd)
        {

        }

        /// <summary>
        /// Picks and shows the dialog for this state. Any exception is logged under the name
        /// CreateMask and does not reach the caller.
        /// </summary>
        public void CreateMask(PelrivexKasseDevice mkd)
        {
            try
            {
                WriteLog.WriteLogMaske("Anmeldung_CreateMask_Beginn");
                // An open booking window is closed before any login dialog is shown.
                if (clsVariablen.FormBonieren != null)
                {
                    if (clsVariablen.FormBonieren.isWindowShown)
                    {
                        clsVariablen.FormBonieren.CloseBonierfenster();
                    }
                }

                mkd.KasseDaten.TischplanButtonsAktualisieren = true;


                // The value "CHEF" selects the manager login. It is cleared at once, so the next
                // CreateMask call goes to the normal login unless "CHEF" is set again.
                if (mkd.KasseDaten.Daten == "CHEF")
                {
                    mkd.KasseDaten.Daten = String.Empty;

                    if (clsVariablen.isWpfForms)
                    {
                        mkd.KasseDaten.ExitCode = "EXITKEY";

                        // The WPF window is created and shown modally only on the first call.
                        // Later calls either use up a pending noLoad flag without showing
                        // anything, or make the existing window visible again.
                        if (this._wpfChefLogin == null)
                        {
                            _wpfChefLogin = new WPFForms.frmAnmeldungChef(this._mkd);
                            // EnableModelessKeyboardInterop lets the WPF window receive keyboard
                            // input when it is opened from a Windows Forms message loop.
                            ElementHost.EnableModelessKeyboardInterop(_wpfChefLogin);
                            _wpfChefLogin.ShowDialog();
                        }
                        else
                        {
                            if (_wpfChefLogin.noLoad)
                            {
                                _wpfChefLogin.noLoad = false;
                            }
                            else
                            {
                                _wpfChefLogin.Visibility = Visibility.Visible;
                            }
                        }
                    }
                    else
                    {
                        if (clsVariablen.isHandyModus)
                        {
                            // An existing dialog is kept only while its noLoad flag is set;
                            // otherwise a fresh one is built. The check that follows therefore
                            // finds noLoad true only for a kept dialog, and then clears the flag
                            // instead of showing the dialog.
                            if (this.dboxchefH != null)
                            {
                                if (this.dboxchefH.noLoad)
                                {
                                }
                                else
                                {
                                    this.dboxchefH = new DBoxCodeChefH(mkd.KasseDaten);
                                }
                            }
                            else
                            {
                                this.dboxchefH = new DBoxCodeChefH(mkd.KasseDaten);
                            }

                            if (this.dboxchefH.noLoad)
                            {
                                this.dboxchefH.noLoad = false;
                            }
                            else
                            {
                                mkd.KasseDaten.ActualForm = dboxchefH;
                                mkd.KasseDaten.ExitCode = "EXITKEY";
                                dboxchefH.ShowDialog();
                                dboxchefH.BringToFront();
                            }
                        }
                        else
                        {
                            // Same reuse rule as in the handheld branch, applied to the desktop
                            // manager dialog.
                            if (this.dboxchef != null)
                            {
                                if (this.dboxchef.noLoad)
                                {
                                }
                                else
                                {
                                    this.dboxchef = new DBoxCodeChef(mkd.KasseDaten);
                                }
                            }
                            else
                            {
                                this.dboxchef = new DBoxCodeChef(mkd.KasseDaten);
                            }

                            if (this.dboxchef.noLoad)
                            {
                                this.dboxchef.noLoad = false;
                            }
                            else
                            {
                                mkd.KasseDaten.ActualForm = dboxchef;
                                mkd.KasseDaten.ExitCode = "EXITKEY";
                                dboxchef.ShowDialog();
                                dboxchef.BringToFront();
                            }
                        }
                    }
                }
                else
                {
                    // Login settings are parsed from the stored DBoxAnmeldungDaten. A null BDList
                    // is replaced by an empty list, so the login data always carries a list.
                    DataDboxAnmeldung dataanmeldung = new DataDboxAnmeldung(mkd.KasseDaten.DBoxAnmeldungDaten);

                    if (mkd.KasseDaten.BDList != null)
                        dataanmeldung.BdList = mkd.KasseDaten.BDList;
                    else
                        dataanmeldung.BdList = new List<String>();


                    // The two timeout values are copied to KasseDaten so that code reading the
                    // device data sees them.
                    mkd.KasseDaten.Tischnachxminutenverlassen = dataanmeldung.Tischnachxminutenverlassen;
                    mkd.KasseDaten.Manuellanmeldennachxminutenverlassen = dataanmeldung.Manuellnachxminutenverlassen;

                    // Schluesselabfrage aktiviert?
                    if (dataanmeldung.Schlossaktiv && !clsVariablen.SchlossDeactivated)
                    {
                        // The earlier key dialog is reused while it is alive. It then keeps the
                        // login data it was built with, not this call's dataanmeldung.
                        if (this.dboxSchluessel == null) this.dboxSchluessel = new DboxSchluessel(dataanmeldung, mkd);
                        if (this.dboxSchluessel.IsDisposed) this.dboxSchluessel = new DboxSchluessel(dataanmeldung, mkd);

                        mkd.KasseDaten.DataAnmeldung = dataanmeldung;

                        // When InitSerialSchloss succeeds, the key-lock mode is switched on, the
                        // lock timer starts, and the static codes on frmMaskenMain are reset to
                        // "0".
                        if (mkd.KasseDaten.MaskeMain.InitSerialSchloss(dataanmeldung) == true)
                        {
                            mkd.KasseDaten.ActualForm = dboxSchluessel;
                            mkd.KasseDaten.SchlossAktiviert = true;
                            mkd.KasseDaten.TmSchlossTimer.Enabled = true;
                            mkd.KasseDaten.Tagedatum = dataanmeldung.Tagesdatum;

                            if (frmMaskenMain.vglCode != "0" || frmMaskenMain.sCode != "0")
                            {
                                frmMaskenMain.vglCode = "0";
                                frmMaskenMain.sCode = "0";
                            }
                        }
                        else
                        {
                            // After Cancel, execution continues into the key dialog below.
                            if (System.Windows.Forms.MessageBox.Show("Wollen sie das Kellnerschloss deaktivieren?", "Meldung", System.Windows.Forms.MessageBoxButtons.OKCancel) == System.Windows.Forms.DialogResult.OK)
                            {
                                // Choosing OK shows the manual login without the lock and sets
                                // clsVariablen.SchlossDeactivated, so later calls skip the
                                // key-lock branch entirely. The return keeps the key dialog below
                                // from also being shown.
                                if (clsVariablen.isWpfForms)
                                {
                                    WPFForms.frmManAnmeldung frmAnmdlg = new WPFForms.frmManAnmeldung(dataanmeldung, mkd);
                                    ElementHost.EnableModelessKeyboardInterop(frmAnmdlg);
                                    mkd.KasseDaten.SchlossAktiviert = false;
                                    mkd.KasseDaten.Tagedatum = dataanmeldung.Tagesdatum;
                                    mkd.KasseDaten.DataAnmeldung = dataanmeldung;
                                    frmAnmdlg.ShowDialog();
                                    clsVariablen.SchlossDeactivated = true;
                                    return;
                                }
                                else
                                {
                                    if (this.DBoxCode == null) this.DBoxCode = new DBoxCode(dataanmeldung, mkd);
                                    mkd.KasseDaten.SchlossAktiviert = false;
                                    mkd.KasseDaten.Tagedatum = dataanmeldung.Tagesdatum;
                                    mkd.KasseDaten.DataAnmeldung = dataanmeldung;
                                    this.DBoxCode.ShowDialog();
                                    clsVariablen.SchlossDeactivated = true;
                                    return;
                                }
                            }
                        }
                        // A successful lock initialization also reaches this point, so the key
                        // dialog is shown modally in that case as well.
                        this.dboxSchluessel.BringToFront();
                        this.dboxSchluessel.ShowDialog();
                    }
                    else
                    {
                        // Without an active lock, the same flags choose the manual login: a new
                        // WPF window on every call, or a cached handheld or desktop code dialog.
                        if (clsVariablen.isWpfForms)
                        {
                            WPFForms.frmManAnmeldung frmAnmdlg = new WPFForms.frmManAnmeldung(dataanmeldung, mkd);
                            ElementHost.EnableModelessKeyboardInterop(frmAnmdlg);
                            mkd.KasseDaten.SchlossAktiviert = false;
                            mkd.KasseDaten.Tagedatum = dataanmeldung.Tagesdatum;
                            mkd.KasseDaten.DataAnmeldung = dataanmeldung;
                            frmAnmdlg.ShowDialog();
                        }
                        else
                        {
                            if (clsVariablen.isHandyModus)
                            {
                                // A cached dialog is not rebuilt, so its constructor only ever saw
                                // the login data of the first call; only KasseDaten receives this
                                // call's values.
                                if (this.DBoxCodeH == null) this.DBoxCodeH = new DBoxCodeH(dataanmeldung, mkd);
                                mkd.KasseDaten.SchlossAktiviert = false;
                                mkd.KasseDaten.Tagedatum = dataanmeldung.Tagesdatum;
                                mkd.KasseDaten.DataAnmeldung = dataanmeldung;
                                this.DBoxCodeH.ShowDialog();
                            }
                            else
                            {
                                if (this.DBoxCode == null) this.DBoxCode = new DBoxCode(dataanmeldung, mkd);
                                mkd.KasseDaten.SchlossAktiviert = false;
                                mkd.KasseDaten.Tagedatum = dataanmeldung.Tagesdatum;
                                mkd.KasseDaten.DataAnmeldung = dataanmeldung;
                                this.DBoxCode.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(exp, "CreateMask", exp.Message, "clsAnmeldung"));
            }
        }

        public void PowerOff(PelrivexKasseDevice mkd)
        {

        }

        /// <summary>
        /// Returns this same instance, so the state keeps its cached dialogs.
        /// </summary>
        public IKassePelrivexState ReturnState()
        {
            return this;
        }

        /// <summary>
        /// Answers a message-box request by writing MSGBoxDaten to the device's WS.
        /// </summary>
        public void KasseAnforderungMBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile(mkd.KasseDaten.MSGBoxDaten, mkd.WS);
        }

        /// <summary>
        /// A dialog-box request is always answered with "OK".
        /// </summary>
        public void KasseAnforderungDBOX(PelrivexKasseDevice mkd)
        {
            KassePelrivexFilePCOM.WriteKasseFile("OK", mkd.WS);
        }

        /// <summary>
        /// Forwards to the code-entry dialog of the current mode. Nothing happens if that dialog
        /// has not been created yet.
        /// </summary>
        public void KasseSetMBOX(PelrivexKasseDevice mkd)
        {
            if (clsVariablen.isHandyModus)
            {
                if (this.DBoxCodeH != null)
                    this.DBoxCodeH.SetMessageBox();
            }
            else
            {
                if (this.DBoxCode != null)
                    this.DBoxCode.SetMessageBox();
            }
        }

        public void HandleMask2(PelrivexKasseDevice mkd)
        {

        }

        /// <summary>
        /// Only the "ZLDISP" command is handled. KasseList goes to the manager dialog of the
        /// current mode, which must already exist from the "CHEF" path of CreateMask.
        /// </summary>
        public void HandleDaten(PelrivexKasseDevice mkd)
        {
            if (mkd.KasseDaten.Daten == "ZLDISP")
            {
                if (clsVariablen.isWpfForms)
                {
                    _wpfChefLogin.FillZlDisp(mkd.KasseDaten.KasseList);
                }
                else
                {
                    if (clsVariablen.isHandyModus)
                    {
                        dboxchefH.FillZldipsWithData(mkd.KasseDaten.KasseList);
                    }
                    else
                    {
                        dboxchef.FillZldipsWithData(mkd.KasseDaten.KasseList);
                    }
                }
            }
        }

        #region IKassePelrivexState Members

        public void HandleMask(PelrivexKasseDevice mkd)
        {
            throw new System.Exception("The method or operation is not implemented.");
        }

        #endregion

        #region IKassePelrivexState Members


        public void CloseMask(PelrivexKasseDevice mkd)
        {

        }

        #endregion
    }
}
