/*
 * Runs the booking form's setup and its chip-reader event handling. Load rebuilds the course
 * lookup and switches the position list between large and normal row layout. When
 * clsVariablen.InitDevicesAgain is set, Load also creates the configured reader, and it starts
 * that reader on every load, before resetting the busy flags and showing categories and booked
 * items. Shown registers the form in clsVariablen, rewires the Inform reader events and scales the
 * list columns once. Most card-present handlers clear _clickBuffer, stop or close their reader,
 * write a CHIPSTATUS file through KassePelrivexFilePCOM and marshal a label change to the UI
 * thread, while card-removed handlers reset the labels only while btnZwBon is disabled.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Media;
using System.Windows.Forms;
using System.IO.Ports;
using System.Windows.Media;
using Klik.Windows.Forms.SizeLib;
using KassePelrivexApplikation;
using KassePelrivexBoniersystem.Forms;
using ExtendedTextBox;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using KassePelrivexApplikation.Mieten;
using KassePelrivexGatWriter;
using LarcomAndYoung.Windows.Forms.Resize;
using PelrivexKasseElPayInterface;
using PelrivexKasseInformACRQOT;
using Microsoft.Win32;
using MouseKeyboardLibrary;
using NFCReader;
using Ordercard;
using GALVONIA.WaiterKey;
using Pervasive.Data.SqlClient;
using Reservierung;
using Sysbytes.ControlLibrary;
using Tischplan;
using MaskeLib;



namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {
        /// <summary>
        /// Runs on every Load of the form, so each step below has to be safe to repeat. Any
        /// exception skips the remaining steps, is logged through clsLogException and is shown in a
        /// message box prefixed with the method name.
        /// </summary>
        private void DboxBonieren_Load(object sender, EventArgs e)
        {
            try
            {
                this.isNullPressed = false;
                // The course lookup is rebuilt from scratch: each entry is split on '|', field 2
                // is parsed as the int key and field 3 is the text, so "a|b|3|name" maps 3 to
                // "name". A repeated key makes Hashtable.Add throw, and fewer than four fields or
                // a non-numeric key also throws; any of these ends up in the catch block.
                _dicGaenge = new Hashtable();
                string[] vGang;
                foreach (var gang in clsVariablen.lGaengeListe)
                {
                    vGang = gang.Split('|');
                    _dicGaenge.Add(int.Parse(vGang[2].Trim()), vGang[3].Trim());
                }

                lblChip.Text = string.Empty;
                // Shown sets aktTiPos to the same "00000" start value.
                this.aktTiPos = "00000";
                // keyboardhook_KeyUp ignores every key while isLoading is true.
                this.isLoading = true;

                // The layout changes only when the configured row size differs from the one
                // recorded in BonierteZeilenGroßegestellt, so repeated loads do not multiply the
                // 1.4 factor. Both branches clear ListScaled, and Shown then applies scaleX on top
                // of the new widths.
                if (_MKD.KasseDaten.BonierzeilenGroß == true && BonierteZeilenGroßegestellt == false)
                {
                    this.lstPositionen.Font = new System.Drawing.Font("Sans Serif", (int)(15 * this.scaleFont), FontStyle.Regular);
                    // The widths come from the stored listPositionenWidth values, not from the
                    // current columns: a stored 100 becomes 140. At i == 2 columns 2, 6, 7 and 8
                    // are set to 0, but the loop later reaches i == 6, so column 6 still ends at
                    // 1.4 times its stored width.
                    for (var i = 0; i < 7; i++)
                    {
                        if (i == 2)
                        {
                            lstPositionen.Columns[i].Width = 0;
                            lstPositionen.Columns[7].Width = 0;
                            lstPositionen.Columns[8].Width = 0;
                            lstPositionen.Columns[6].Width = 0;
                            continue;
                        }
                        lstPositionen.Columns[i].Width = (int)(listPositionenWidth[i] * 1.4);
                    }
                    // Scrolling stays off in the large layout.
                    lstPositionen.Scrollable = false;
                    BonierteZeilenGroßegestellt = true;
                    ListScaled = false;
                }
                else if (_MKD.KasseDaten.BonierzeilenGroß == false && BonierteZeilenGroßegestellt == true)
                {
                    // The font returns to OriginalPositionenFontsize times scaleFont. Only columns
                    // 0 to 6 are reset from listPositionenWidth, so columns 7 and 8 keep their
                    // current width.
                    this.lstPositionen.Font = new System.Drawing.Font("Sans Serif", (int)(OriginalPositionenFontsize * this.scaleFont), FontStyle.Regular);
                    for (var i = 0; i < 7; i++)
                    {
                        
                        lstPositionen.Columns[i].Width = listPositionenWidth[i];
                    }
                    BonierteZeilenGroßegestellt = false;
                    ListScaled = false;
                }

                // The flag is cleared before the reader is built, so later loads reuse the reader
                // object kept in clsVariablen. The event subscriptions made here point at this
                // form instance.
                if (clsVariablen.InitDevicesAgain)
                {
                    clsVariablen.InitDevicesAgain = false;
                    switch (_MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "G":
                            break;
                        case "B":
                            // After subscribing, the card labels are reset directly. That reset
                            // only takes effect while btnZwBon is disabled.
                            clsVariablen.m_gatadvanced = new frmGatWriterAdvanced();
                            if (clsVariablen.m_gatadvanced != null)
                            {
                                clsVariablen.m_gatadvanced.CardInReader += m_gatadvanced_CardInReader;
                                clsVariablen.m_gatadvanced.CardNotInReader += m_gatadvanced_CardNotInReader;
                            }
                            this.SetChipSipassNoChipPresent(new object(), new EventArgs());
                            break;
                        case "C":
                            clsVariablen.Ordercard = new OrdercardExtern(_MKD.KasseDaten.ChipLeserCom, _MKD.KasseDaten.ChipBaud);
                            if (clsVariablen.Ordercard != null)
                            {
                                clsVariablen.Ordercard.OnOrderCardIDReceived += _ordercard_OnOrderCardIDReceived;
                                clsVariablen.Ordercard.OnOrderCardRemoved += _ordercard_OnOrderCardRemoved;
                            }
                            break;
                        case "P":
                            clsVariablen.NfcReader = new NFCReader.NFCReader(_MKD.KasseDaten.ChipLeserCom, "P");
                            if (clsVariablen.NfcReader != null)
                            {
                                clsVariablen.NfcReader.GetCardnumberEventTypP += _nfcReader_GetCardnumberEvent;
                                clsVariablen.NfcReader.CardRemoved += _nfcReader_CardRemoved;
                            }
                            break;
                        case "M":
                            // The first argument joins clsVariablen.AccKey and AccCode with a
                            // comma. If MprReaderFound is false, Chipleser is emptied, so the
                            // start switch below and the switch in Shown match no case for this
                            // reader. The failure is logged and shown, and btnZwBon is disabled.
                            clsVariablen.m_mprChipLeser = new clsMprChipMicrotronic(clsVariablen.AccKey + "," + clsVariablen.AccCode, _MKD.KasseDaten.ChipLeserCom, _MKD);
                            if (!clsVariablen.m_mprChipLeser.MprReaderFound)
                            {
                                // fallback to default
                                _MKD.KasseDaten.Chipleser = string.Empty;
                                WriteLog.WriteLogFileOM("Chipleser Microtronic wurde nicht gefunden");
                                this.ShowChipMessageBox("Chip-Reader von Microtronic wurde nicht gefunden!");
                                this.btnZwBon.Enabled = false;
                            }
                            break;
                        case "E":
                            // The "E" and "Z" readers get no event subscriptions here.
                            clsVariablen.m_ChipEvis = new clsChipEvis(_MKD.KasseDaten.ChipLeserCom, _MKD.KasseDaten.ChipBaud, _MKD.KasseDaten.ChipDatenBit, _MKD);
                            break;
                        case "Z":
                            clsVariablen.m_ChipKaufmann = new IKaufmannActiveXLeser.KaufmannMR1(_MKD.KasseDaten.ChipLeserCom, clsVariablen.ChipNurUidlesen);
                            break;
                        case "S":
                            clsVariablen.m_ChipSipass = new clsChipSipass(_MKD.KasseDaten.ChipLeserCom, _MKD.KasseDaten.ChipBaud, _MKD.KasseDaten.ChipDatenBit, _MKD);
                            if (clsVariablen.m_ChipSipass != null)
                            {
                                clsVariablen.m_ChipSipass.ChipSipassEvent += m_ChipSipass_ChipSipassEvent;
                                clsVariablen.m_ChipSipass.ChipSipassNoChipEvent += new EventHandler(m_ChipSipass_ChipSipassNoChipEvent);
                            }
                            break;
                        case "F":
                            // This reader is built with an empty string and 0. Its events are
                            // attached in Shown, not here.
                            clsVariablen.informACR89QOT = new cInformARC89QOT(string.Empty, 0, clsVariablen.Workstation);
                            break;
                    }
                }

                // Starting runs on every load, whether or not a reader was just created, and it
                // uses Chipleser as it stands now, which may have been emptied above. Only "C",
                // "P", "F" and "S" set ChipPolling here, and Shown adjusts btnZwBon only when
                // ChipPolling is true.
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "M":
                        if (clsVariablen.m_mprChipLeser != null)
                        {
                            clsVariablen.m_mprChipLeser.StartReader();
                        }
                        break;
                    case "G":
                        break;
                    case "B":
                        // The label is emptied and then given the ready text, and the guest labels
                        // are cleared.
                        this.lblChip.Text = string.Empty;
                        this.lblGastname.Text = string.Empty;
                        this.lblGastKurz.Text = string.Empty;
                        this.lblChip.Text = "Kartenleser bereit";
                        break;
                    case "C":
                        _MKD.KasseDaten.ChipPolling = true;
                        if (clsVariablen.Ordercard != null) clsVariablen.Ordercard.StartReader();
                        break;
                    case "P":
                        _MKD.KasseDaten.ChipPolling = true;
                        if (clsVariablen.NfcReader != null) clsVariablen.NfcReader.StartReader();
                        break;
                    case "F":
                        this.lblChip.Text = "Quickleser bereit....";
                        _MKD.KasseDaten.ChipPolling = true;
                        if (clsVariablen.informACR89QOT != null) clsVariablen.informACR89QOT.StartReader();
                        break;
                    case "E":
                        if (clsVariablen.m_ChipEvis != null) clsVariablen.m_ChipEvis.StartReader();
                        break;
                    case "Z":
                        if (clsVariablen.m_ChipKaufmann != null) clsVariablen.m_ChipKaufmann.OpenReader();
                        break;
                    case "S":
                        _MKD.KasseDaten.ChipPolling = true;
                        if (clsVariablen.m_ChipSipass != null) clsVariablen.m_ChipSipass.StartReader();
                        break;
                }

                // A fresh click buffer is created on each load. The card-present handlers clear it
                // when a card is detected.
                this._clickBuffer = new List<SBButton>();
                this.oldColor = this.btnUmschalt.BackColor;
                clsVariablen.IsPgmModus = false;
                this.bPgm = false;
                // btnPGM and btnZoom take btnWB's background colour, which matches the IsPgmModus
                // and bPgm flags that were just turned off.
                this.btnPGM.BackColor = this.btnWB.BackColor;
                this.btnZoom.BackColor = this.btnWB.BackColor;
                this.arNextSite = false;
                this.iPosIndex = -1;
                InitDisplayButtons();

                // Table numbers from 99500 to 99599, bounds included, set isFassungsTisch.
                // Entering that range always clears the remembered category button. Leaving it
                // clears the button once: for example, 99550 followed by 12 clears the button on
                // both loads, after which the flag is false.
                if (_MKD.KasseDaten.Tischnummer >= 99500 && _MKD.KasseDaten.Tischnummer <= 99599)
                {
                    isFassungsTisch = true;
					clsVariablen.BonierSparteButton = null;
                }
                else
                {
					if (isFassungsTisch)
						clsVariablen.BonierSparteButton = null;
					
					isFassungsTisch = false;
                }

                // These busy flags gate keyboardhook_KeyUp, so they are reset before any user
                // input can arrive.
                this.isBonierungAktiv = false;
                this.isMBAktiv = false;
                this.isUpDown = false;
                this.isStornoAktiv = false;
                this.isChipAktiv = false;
                clsVariablen.isButtonAktiv = false;
                
                // When a remembered category button exists and MerkeKartenzuordnung is set, its
                // click is replayed. isLoading is dropped during the replay and restored
                // afterwards unless bsparte_Click already changed it. The categories are built
                // first only if hashproSp is empty, and NotRefreshPreis is held true while they
                // are built.
                if (clsVariablen.BonierSparteButton != null && clsVariablen.MerkeKartenzuordnung == true)
                {
                    if (isLoading)
                    {
                        isLoading = false;
                    }
					
                    this.NotRefreshPreis = true;
					
                    if (hashproSp.Count == 0)
                        this.DisplaySparten(aktKarte, false);
					
                    this.NotRefreshPreis = false;
                    bsparte_Click(clsVariablen.BonierSparteButton, new EventArgs());
                    if (!isLoading)
                    {
                        isLoading = true;
                    }
                }
                else
                {
                    // Without a replay, vglaktKarte is emptied before the categories for aktKarte
                    // are displayed.
                    this.vglaktKarte = string.Empty;
                    this.DisplaySparten(aktKarte, false);
                }
                
                // The booked items are refreshed and the input fields are emptied, ready for a
                // quantity entry.
                this.eingabeMenge = true;
                this.RefreshBonierteArtikel(false);
                this.txtEingabe.Text = string.Empty;
                this.lblEingabeOK.Text = string.Empty;

                // If the change mode was active, its flag is cleared and SetAenderungVisible(true)
                // shows the change controls again.
                if (isAenderungWasAktiv)
                {
                    isAenderungWasAktiv = false;
                    SetAenderungVisible(true);
                }
            }
            catch (Exception ex)
            {
                clsLogException _logexcption = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("DboxBonieren_Load " + ex.Message);
            }

        }

        /// <summary>
        /// A user drag cannot resize a column: NewWidth is pinned to the current width and the
        /// change is cancelled.
        /// </summary>
        private void lstPositionen_ColumnWidthChanging(object sender, ColumnWidthChangingEventArgs e)
        {
            //Anweisungen um nicht Änderungen an den Spaltenbreiten vorzunehmen
            e.NewWidth = lstPositionen.Columns[e.ColumnIndex].Width;
            e.Cancel = true;
        }

        /// <summary>
        /// Runs after the form is first displayed. The start mask is hidden, the window state
        /// follows Vollbild, the form is registered as clsVariablen.FormBonieren and the bon timer
        /// event is raised with true. Exceptions in the try block are only logged.
        /// </summary>
        private void DboxBonieren_Shown(object sender, EventArgs e)
        {
            if (clsVariablen.Hintergrundmaske != null)
                clsVariablen.Hintergrundmaske.HideStartMaske();

            if (_MKD.KasseDaten.Vollbild)
                this.WindowState = FormWindowState.Maximized;
            else
                this.WindowState = FormWindowState.Normal;

            clsVariablen.FormBonieren = this;

            clsVariablen.RaiseBonTimerEvent(true);
            this.isNullPressed = false;
            this.isClosingOK = false;
            try
            {
                this.txtEingabe.Focus();
                this.isWindowShown = true;
                this.aktTiPos = "00000";

                // btnZwBon is adjusted only while ChipPolling is true. "G" enables it, and every
                // other listed reader code disables it; an unlisted code, such as the empty value
                // left by a failed Microtronic start, leaves it unchanged.
                if (_MKD.KasseDaten.ChipPolling)
                {
					switch (_MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "M":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "G":
                            this.btnZwBon.Enabled = true;
                            break;
                        case "B":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "C":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "P":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "E":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "Z":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "S":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "F":
                            // Each handler is removed before it is added again, so repeated Shown
                            // calls leave exactly one subscription per event. Removing a handler
                            // that is not attached does nothing.
                            if (clsVariablen.informACR89QOT != null)
                            {
                                clsVariablen.informACR89QOT.InformACRCardAvailableEvent -= new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRCardAvailableEvent);
                                clsVariablen.informACR89QOT.InformACRNoCardEvent -= informACR89QOT_InformACRNoCardEvent;
                                clsVariablen.informACR89QOT.InformACRCardError -= informACR89QOT_InformACRCardError;
                                clsVariablen.informACR89QOT.InformACRNTransactionResult -= new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRNTransactionResult);
                                clsVariablen.informACR89QOT.InformACRCardAvailableEvent+=new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRCardAvailableEvent);
                                clsVariablen.informACR89QOT.InformACRNoCardEvent += informACR89QOT_InformACRNoCardEvent;
                                clsVariablen.informACR89QOT.InformACRCardError += informACR89QOT_InformACRCardError;
                                clsVariablen.informACR89QOT.InformACRNTransactionResult += new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRNTransactionResult);
                            }
                            
                            this.btnZwBon.Enabled = false;
                            break;
                    }
                }
                
                // The panel and button geometry is captured only on the first Shown, so the stored
                // values keep the designer layout even if the controls are moved later.
                if (isSizeSaved == false)
                {
                    isSizeSaved = true;
                    SizeOfPanelBeilKarte = pnBeilKarte.Size;
                    LocationOfPanelBeilKarte = pnBeilKarte.Location;
                    SizeOfbtnBeilagen = btnBeilagen.Size;
                    SizeOfbtnKarte = btnKarte.Size;
                    LocationOfbtnKarte = btnKarte.Location;
                    LocationOfbtnBeilage = btnBeilagen.Location;
                }
                
                // Columns are scaled by scaleX once after each load that cleared ListScaled: for
                // example, 140 with scaleX 1.25 becomes 175. In the large layout column 2 is
                // skipped because it stays hidden at 0.
                if (this.ListScaled == false)
                {
                    this.ListScaled = true;
                    if (_MKD.KasseDaten.BonierzeilenGroß == true)
                    {
                        for (var i=0;i<7;i++)
                        {
                            if (i == 2) continue;
                            lstPositionen.Columns[i].Width = (int)(lstPositionen.Columns[i].Width * scaleX);
                        }
                    }
                    else
                    {
                        for (var i = 0; i < lstPositionen.Columns.Count; i++)
                        {
                            lstPositionen.Columns[i].Width =
                                (int)(lstPositionen.Columns[i].Width * this.scaleX);
                        }
                    }
                }

                // The form coordinates are the stored position plus pnArtikel's offset: for
                // example, Xpos 100 with pnArtikel at x 479 gives 579.
                clsVariablen.SqlHandlerForm = this;
                _MKD.KasseDaten.XposForm1 = _MKD.KasseDaten.Xpos + pnArtikel.Location.X;
                _MKD.KasseDaten.YposForm1 = _MKD.KasseDaten.Ypos + pnArtikel.Location.Y;
                this.BringToFront();
            }
            catch (Exception ex)
            {
                clsLogException _logexcption = new clsLogException(ex, clsVariablen.Workstation);
            }

        }

        /// <summary>
        /// A card error writes the "C" state file for workstation _MKD.WS.
        /// </summary>
        private void informACR89QOT_InformACRCardError(Object o, KassePelrivexInformACRArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);

        }
        /// <summary>
        /// When a result arrives, the _frmInform dialog is closed if it exists, and the lock timer
        /// is re-enabled when the lock is active. Status 1 writes "OK"; any other status sets
        /// IsChipButtonBoniersystem and writes "C".
        /// </summary>
        private void informACR89QOT_InformACRNTransactionResult(Object o, KassePelrivexInformACRArgs e)
        {
            if(_frmInform!=null)
                _frmInform.Close();

            if (_MKD.KasseDaten.SchlossAktiviert)
            {
                _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
            }
            if (e._status == 1)
            {
                KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
            }
            else
            {
                _MKD.KasseDaten.IsChipButtonBoniersystem = true;
                KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
            }
        }


        /// <summary>
        /// Only status 1 is handled. The "F" reader is stopped so it delivers no further card until
        /// it is started again, and the card data in _uebergabe is written to the CHIPSTATUS file
        /// before the label is updated.
        /// </summary>
        private void informACR89QOT_InformACRCardAvailableEvent(Object o, KassePelrivexInformACRArgs e)
        {
            if (e._status == 1)
            {
                isChipAktiv = true;
                _clickBuffer.Clear();
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "F":
                        if (clsVariablen.informACR89QOT != null) clsVariablen.informACR89QOT.StoppReader();
                        break;
                }

                isChipPolling = true;
                KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e._uebergabe, _MKD.WS);
                EventHandler se = new EventHandler(SetOrdercardText);
                // Reader events may arrive off the UI thread, so the label change is marshalled
                // through Invoke when required.
                if (this.InvokeRequired)
                    this.Invoke(se, new object[] { o, e });
                else
                {
                    this.lblChip.Text = "Kartendaten werden gelesen";
                }
            }
        }

        /// <summary>
        /// Polling is marked inactive, and the "Quickleser" ready text is restored on the UI
        /// thread.
        /// </summary>
        private void informACR89QOT_InformACRNoCardEvent(object sender, EventArgs e)
        {
            this.isChipPolling = false;
            EventHandler se = new EventHandler(SetInformACRNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(se, new object[] {sender, e});
            }
            else
                this.SetInformACRNoChipPresent(sender, e);
        }

        /// <summary>
        /// NFC and Ordercard removals share the generic reset, which shows "Kartenleser bereit".
        /// </summary>
        private void _nfcReader_CardRemoved(object sender, NFCReader.NFCReader.CustomEventArgs e)
        {
            this.isChipPolling = false;
            EventHandler se = new EventHandler(SetChipSipassNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(se, new object[] { sender, e });
            }
            else
                this.SetChipSipassNoChipPresent(sender, e);
        }

        /// <summary>
        /// No status check is made here. The card number is looked up through GetChipDetails and
        /// its ISaldo is copied into e.Chipsaldo before the reader is closed. ConvertHexToNumber
        /// chooses whether Uebergabe_numeric or Uebergabe is written.
        /// </summary>
        private void _nfcReader_GetCardnumberEvent(object sender, NFCReader.NFCReader.CustomEventArgs e)
        {
            this.isChipAktiv = true;
            _clickBuffer.Clear();
            clsChipDetails _Details = GetChipDetails(e.lCardNumber);

            e.Chipsaldo = _Details.ISaldo;

            switch (_MKD.KasseDaten.Chipleser.Trim())
            {
                case "P":
                    if (clsVariablen.NfcReader != null) clsVariablen.NfcReader.CloseReader();
                    break;
            }
            this.isChipPolling = true;
            if (clsVariablen.ConvertHexToNumber)
                KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e.Uebergabe_numeric, _MKD.WS);
            else
                KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e.Uebergabe, _MKD.WS);
            
            EventHandler se = new EventHandler(SetOrdercardText);
            if (this.InvokeRequired)
                this.Invoke(se, new object[] { sender, e });
            else
            {
                this.lblChip.Text = "Kartendaten werden gelesen";
            }
        }

        void _ordercard_OnOrderCardRemoved(Object o, OrderCardEventArgs e)
        {
            this.isChipPolling = false;
            EventHandler se = new EventHandler(SetChipSipassNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(se, new object[] { o, e });
            }
            else
                this.SetChipSipassNoChipPresent(o, e);
        }

        /// <summary>
        /// Only status 1 is handled. The flow matches the NFC handler: the balance is looked up,
        /// the "C" reader is closed, polling is flagged and CHIPSTATUS is written. Exceptions are
        /// sent both to WriteLog and to clsLogException.
        /// </summary>
        void _ordercard_OnOrderCardIDReceived(Object o, OrderCardEventArgs e)
        {
            try
            {
                if (e.Status == 1)
                {
                    this.isChipAktiv = true;
                    _clickBuffer.Clear();
                    clsChipDetails _Details = GetChipDetails(e.OrderCardNumID);

                    e.Chipsaldo = _Details.ISaldo;

                    switch (_MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "C":
                            if (clsVariablen.Ordercard != null) clsVariablen.Ordercard.CloseReader();
                            break;
                    }

                    this.isChipPolling = true;
                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e.Uebergabe, _MKD.WS);
                    EventHandler se = new EventHandler(SetOrdercardText);
                    if (this.InvokeRequired)
                        this.Invoke(se, new object[] { o, e });
                    else
                    {
                        this.lblChip.Text = "Kartendaten werden gelesen";
                    }

                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "_ordercard-OnOrdercardIDReceived", ex.Message, "DboxBonieren"));
                clsLogException _logexcption = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// This is the UI-thread target that the reader handlers pass to Invoke to show the reading
        /// text.
        /// </summary>
        private void SetOrdercardText(object sender, EventArgs e)
        {
            this.lblChip.Text = "Kartendaten werden gelesen";
        }

        private void m_gatadvanced_CardNotInReader(object sender, KassePelrivexChipGATAdvancedArgs e)
        {
            EventHandler evh = new EventHandler(SetChipSipassNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(evh, new object[] { sender, e });
            }
            else
                this.SetChipSipassNoChipPresent(sender, e);
        }

        /// <summary>
        /// For status 1, the button setup is marshalled to the UI thread. This path does not set
        /// isChipAktiv or isChipPolling.
        /// </summary>
        void m_gatadvanced_CardInReader(object sender, KassePelrivexChipGATAdvancedArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    if (this.InvokeRequired)
                    {
                        KassePelrivexChipGATAdvancedHandler ev = new KassePelrivexChipGATAdvancedHandler(SetChipGatAdvancedButton);
                        this.Invoke(ev, new object[] { sender, e });
                    }
                    else
                        this.SetChipGatAdvancedButton(sender, e);
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-Event", ex.Message, "DboxBonieren"));
            }
        }
        /// <summary>
        /// Invoke is called without an InvokeRequired check; on the UI thread it runs the delegate
        /// synchronously.
        /// </summary>
        private void m_ChipSipass_ChipSipassNoChipEvent(object sender, EventArgs e)
        {
            EventHandler evh = new EventHandler(SetChipSipassNoChipPresent);
            this.Invoke(evh, new object[] { sender, e });
        }

        /// <summary>
        /// The labels are reset only while btnZwBon is disabled. When Shown has enabled it, as for
        /// "G" with polling, the guest labels keep their text.
        /// </summary>
        private void SetChipSipassNoChipPresent(object o, EventArgs e)
        {
            if (!this.btnZwBon.Enabled)
            {
                this.lblChip.Text = string.Empty;
                this.lblGastname.Text = string.Empty;
                this.lblGastKurz.Text = string.Empty;
                this.lblChip.Text = "Kartenleser bereit";
            }
        }

        /// <summary>
        /// This matches the generic reset but shows the Quickleser ready text.
        /// </summary>
        private void SetInformACRNoChipPresent(object o, EventArgs e)
        {
            if (!this.btnZwBon.Enabled)
            {
                this.lblChip.Text = string.Empty;
                this.lblGastname.Text = string.Empty;
                this.lblGastKurz.Text = string.Empty;
                this.lblChip.Text = "Quickleser bereit";
            }
        }

        /// <summary>
        /// For status 1, the Sipass card handling is invoked on the UI thread. Exceptions,
        /// including those from Invoke, are only logged.
        /// </summary>
        void m_ChipSipass_ChipSipassEvent(object o, KassePelrivexChipSipassArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    KassePelrivexChipSipassHandler ev = new KassePelrivexChipSipassHandler(SetChipSiPassButton);
                    this.Invoke(ev, new object[] { o, e });
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-Event", ex.Message, "DboxBonieren"));
            }
        }
        /// <summary>
        /// When reached through m_gatadvanced_CardInReader, this runs on the UI thread, so the
        /// InvokeRequired branch is normally not taken and the label is simply set again.
        /// </summary>
        private void SetChipGatAdvancedButton(object sender, KassePelrivexChipGATAdvancedArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    _clickBuffer.Clear();

                    //file KA000 anlegen
                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e._uebergabe, _MKD.WS);
                    this.lblChip.Text = "Kartendaten werden gelesen";

                    EventHandler se = new EventHandler(SetOrdercardText);
                    if (this.InvokeRequired)
                        this.Invoke(se, new object[] { sender, e });
                    else
                    {
                        this.lblChip.Text = "Kartendaten werden gelesen";
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-SetChipGATAdvanced", ex.Message, "DboxBonieren"));
                clsLogException _logexcption = new clsLogException(ex, clsVariablen.Workstation);
            }
        }
        /// <summary>
        /// For status 1, Sipass polling is stopped before the card data is written, so no second
        /// card event starts while the file is being handled.
        /// </summary>
        private void SetChipSiPassButton(object sender, KassePelrivexChipSipassArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    this.isChipAktiv = true;
                    _clickBuffer.Clear();
                    switch (_MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "S":
                            if (clsVariablen.m_ChipSipass != null) clsVariablen.m_ChipSipass.StopPolling();
                            break;
                    }

                    this.isChipPolling = true;
                    //file KA000 anlegen
                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e._uebergabe, _MKD.WS);
                    EventHandler se = new EventHandler(SetOrdercardText);
                    if (this.InvokeRequired)
                        this.Invoke(se, new object[] { sender, e });
                    else
                    {
                        this.lblChip.Text = "Kartendaten werden gelesen";
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-SetChipSipassButton", ex.Message, "DboxBonieren"));
                clsLogException _logexcption = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Keys are ignored while the code mask file exists for this workstation, while any busy or
        /// loading flag is set, or while the hook is stopped. Escape, F6, F4 without Alt, F3 and F2
        /// stop the hook before calling their button handler. As a result, later keys fail the
        /// IsStarted check until something restarts the hook; only F9 and Alt+F4 start it again
        /// here.
        /// </summary>
        private void keyboardhook_KeyUp(object sender, KeyEventArgs e)
        {
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;

            if (this.isBonierungAktiv || this.isStornoAktiv || this.isUpDown ||
                this.isPreiseRefreshAktiv || this.isLoading)
                return;

            if (this.keyboardhook.IsStarted == false)
                return;
		
            if (e.KeyCode == Keys.Escape)
            {
                this.keyboardhook.Stop();
                this.btnPushButton_Click(this.btnAbmelden, new EventArgs());
            }
            if (e.KeyCode == Keys.F6)
			{
                this.keyboardhook.Stop();
				this.btnSto_Click(this.btnSto, new EventArgs());
            }
            if (e.KeyCode == Keys.F9)
			{
                this.btnPushButton_Click(this.btnZwBon, new EventArgs());
                this.keyboardhook.Start();
            }
            if (e.KeyCode == Keys.F4)
            {
                if (e.Alt == false)
                {
                    this.keyboardhook.Stop();
                    this.btnPushButton_Click(this.btnWB, new EventArgs());
                }
                else
                    this.keyboardhook.Start();
            }
            if (e.KeyCode == Keys.F3)
            {
                this.keyboardhook.Stop();
                this.btnPushButton_Click(this.btnSplt, new EventArgs());
            }
            if (e.KeyCode == Keys.F2)
            {
                this.keyboardhook.Stop();
                this.btnPushButton_Click(this.btnRE, new EventArgs());
            }
        }

        /// <summary>
        /// Keys are handled only on key up; this handler does nothing.
        /// </summary>
        private void keyboardhook_KeyDown(object sender, KeyEventArgs e)
        {
            
        }

        /// <summary>
        /// Positions are fixed pixel values and are not multiplied by scaleX. The left-handed
        /// layout puts the display and function panels at x 550 and the article and category panels
        /// at x 2. The right-handed layout mirrors this with x 2 and x 479; pnArtikel keeps
        /// KeyValueAlt as its y in both.
        /// </summary>
        private void SwitchAnzeigeToRightOrLeft(bool lefthanded)
        {
            int Xpos = 550;
            if (lefthanded)
            {
                pnAnzeige.Location = new Point(Xpos, 2);
                pnView.Location = new Point(Xpos, 64);
                pnFunktionen.Location = new Point(Xpos, 351);
                pnInfo.Location = new Point(Xpos, 309);
                pnArtikel.Location = new Point(2, KeyValueAlt);
                pnSparten.Location = new Point(2, 3);

                btnAbmelden.Location = new Point(376, 10);
                btnTi.Location = new Point(281, 10);
                btnRetr.Location = new Point(113, 10);

                lblTischnummer.Location = new Point(232, 25);
                lblRetr.Location = new Point(23, 25);
                lblTagesdatum.Location = new Point(11, 4);
            }
            else
            {
                pnAnzeige.Location = new Point(2, 2);
                pnView.Location = new Point(2, 64);
                pnFunktionen.Location = new Point(2, 351);
                pnInfo.Location = new Point(2, 309);
                pnArtikel.Location = new Point(479, KeyValueAlt);
                pnSparten.Location = new Point(479, 3);

                btnAbmelden.Location = new Point(7, 10);
                btnTi.Location = new Point(91, 10);
                btnRetr.Location = new Point(251, 10);

                lblTischnummer.Location = new Point(162, 25);
                lblRetr.Location = new Point(355, 25);
                lblTagesdatum.Location = new Point(373, 4);
            }
        }

        /// <summary>
        /// Every function button listed here ends up hidden, disabled or both. btnTi and btnTi2 are
        /// only hidden, and btnKarte and btnZoom are only disabled. Any button that should appear
        /// has to be made visible and enabled again afterwards.
        /// </summary>
        private void SetDisplayButtonsVisible()
		{
            // unsichtbar machen
            this.btnTi.Visible = false;
            this.btnTi2.Visible = false;
            this.btnRetr.Visible = false;
            this.btnEdit.Visible = false;
            this.btnBeilagen.Visible = false;
            this.btnKarte.Enabled = false;
            this.btnRE.Visible = false;
            this.btnWB.Visible = false;
            this.btnBarNormal.Visible = false;
            this.btnSplt.Visible = false;
            this.btnZwBon.Visible = false;
            this.btnSto.Visible = false;
            this.btnRabatt.Visible = false;
            this.btnBestellvorschlag.Visible = false;
            this.btnCC.Visible = false;
            this.btnBK.Visible = false;
            this.btnSammeln.Visible = false;
            this.btnPGM.Visible = false;
            this.btnMwst.Visible = false;
            this.btnProduktInfo.Visible = false;
            this.btnZwBonSB.Visible = false;
            this.btnZwReSB.Visible = false;
            this.btnAr.Visible = false;
            this.btnManChip.Visible = false;
            this.btnMBDisp.Visible = false;
            this.btnGang.Visible = false;
            this.btnRetr.Enabled = false;
            this.btnEdit.Enabled = false;
            this.btnBeilagen.Enabled = false;
            this.btnKarte.Enabled = false;
            this.btnRE.Enabled = false;
            this.btnWB.Enabled = false;
            this.btnBarNormal.Enabled = false;
            this.btnSplt.Enabled = false;
            this.btnZwBon.Enabled = false;
            this.btnSto.Enabled = false;
            this.btnRabatt.Enabled = false;
            this.btnBestellvorschlag.Enabled = false;
            this.btnCC.Enabled = false;
            this.btnBK.Enabled = false;
            this.btnSammeln.Enabled = false;
            this.btnPGM.Enabled = false;
            this.btnMwst.Enabled = false;
            this.btnProduktInfo.Enabled = false;
            this.btnZwBonSB.Enabled = false;
            this.btnZwReSB.Enabled = false;
            this.btnAr.Enabled = false;
            this.btnManChip.Enabled = false;
            this.btnMBDisp.Enabled = false;
            this.btnGang.Enabled = false;
            this.btnZoom.Enabled = false;
		}
    }
}
