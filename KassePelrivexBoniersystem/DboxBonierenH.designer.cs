using Krypto3_net.Classes;
using MaskePelrivexGatWriter;
using MaskePelrivexIFKaufmann;
using MaskePelrivexMRT;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microtronic_MPR;
using System.Data.SqlClient;
using MaskePelrivexEFT_Pepper;
using System.Collections;
using DorraVo;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH : System.Windows.Forms.Form
    {
        #region DboxBonieren
        private void DboxBonieren_Load(object sender, System.EventArgs e)
        {
            try
            {
                //Pieps Flag
                isNullPressed = false;
                _dicGaenge = new Hashtable();

                //Glaenge in Dictionary einlesen
                foreach (string l in clsVariablen.lGaengeListe)
                {
                    string[] sCode = l.Split('|');
                    _dicGaenge.Add(Int32.Parse(sCode[2].Trim()), sCode[3].Trim());
                }

                //wichtig bei Chip
                lblChip.Text = string.Empty;


                this.aktTiPos = "00000";
                this.isLoading = true;

                #region Bonier Zeilen Gross
                if (_MKD.KasseDaten.BonierzeilenGroß && !this.BonierteZeilenGroßegestellt)
                {
                    this.lstPositionen.Font = new System.Drawing.Font("Sans Serif",
                                 (float)(int)((double)15 * this.scaleFont), FontStyle.Regular);
                    for (int i = 0; i < 7; i++)
                    {
                        if (i == 2)
                        {
                            this.lstPositionen.Columns[i].Width = 0;
                            this.lstPositionen.Columns[7].Width = 0;
                            this.lstPositionen.Columns[8].Width = 0;
                            this.lstPositionen.Columns[6].Width = 0;
                        }
                        else
                            this.lstPositionen.Columns[i].Width = (int)(listPositionenWidth[i] * 1.4);
                    }
                    lstPositionen.Scrollable = false;
                    this.BonierteZeilenGroßegestellt = true;
                    this.ListScaled = false;
                }
                else
                {
                    if (!_MKD.KasseDaten.BonierzeilenGroß && this.BonierteZeilenGroßegestellt)
                    {
                        this.lstPositionen.Font = new System.Drawing.Font("Sans Serif",
                                 (float)(int)((double)this.OriginalPositionenFontsize * this.scaleFont), FontStyle.Regular);
                        for (int i = 0; i < 7; i++)
                        {
                            this.lstPositionen.Columns[i].Width = listPositionenWidth[i];
                        }
                        this.BonierteZeilenGroßegestellt = false;
                        this.ListScaled = false;
                    }
                }
                #endregion

                #region Chipleser init  
                #region tabelle ChipLeser
                if (clsVariablen.InitDevicesAgain) //normalerweise wird der chipleser bei bonierogramm einmal nur aufgerufen
                {
                    clsVariablen.InitDevicesAgain = false;
                    switch (this._MKD.KasseDaten.Chipleser.Trim())
                    {

                        #region Gat alter Leser wird nich mehr genutzt
                        //alter GATLeser
                        case "G":
                            break;
                        #endregion
                        #region neuer ChipLeser
                        //neuer ChipLeser mit polling
                        case "B":

                            clsVariablen.m_gatadvanced = new KassePelrivexGatWriter.frmGatWriterAdvanced();
                            if (clsVariablen.m_gatadvanced != null)
                            {
                                clsVariablen.m_gatadvanced.CardInReader += new KassePelrivexGatWriter.KassePelrivexChipGATAdvancedHandler(m_gatadvanced_CardInReader);

                                clsVariablen.m_gatadvanced.CardNotInReader += new KassePelrivexGatWriter.KassePelrivexChipGATAdvancedHandler(m_gatadvanced_CardNotInReader);
                            }
                            SetChipSipassNoChipPresent(new object(), new EventArgs());
                            break;

                        #endregion
                        #region ChipleserOrdercard
                        //kartenleser kommunikation serialport
                        case "C":
                            clsVariablen.Ordercard = new Ordercard.OrdercardExtern(this._MKD.KasseDaten.ChipLeserCom, this._MKD.KasseDaten.ChipBaud);
                            if (clsVariablen.Ordercard != null)
                            {
                                clsVariablen.Ordercard.OnOrderCardIDReceived += new Ordercard.OrdercardExtern.OrderCardEventDelegate(this._ordercard_OnOrderCardIDReceived);
                                clsVariablen.Ordercard.OnOrderCardRemoved += new Ordercard.OrdercardExtern.OrderCardEventDelegate(this._ordercard_OnOrderCardRemoved);

                            }
                            break;
                        #endregion
                        #region ChipleserNFCReader
                        //Chip Leser NFCReader NxP
                        case "P":
                            clsVariablen.NfcReader = new NFCReader.NFCReader(this._MKD.KasseDaten.ChipLeserCom, "P");
                            //// Meldung von der NFC LIB
                            if (clsVariablen.NfcReader != null)
                            {
                                clsVariablen.NfcReader.GetCardnumberEventTypP += new EventHandler<NFCReader.NFCReader.CustomEventArgs>(this._nfcReader_GetCardnumberEvent);
                                clsVariablen.NfcReader.CardRemoved += new EventHandler<NFCReader.NFCReader.CustomEventArgs>(this._nfcReader_CardRemoved);
                            }

                            break;
                        #endregion
                        #region Mprleser
                        //mprleser microtronic
                        case "M":
                            clsVariablen.m_mprChipLeser = new clsMprChipMicrotronic((clsVariablen.AccKey + "," + clsVariablen.AccCode), this._MKD.KasseDaten.ChipLeserCom, _MKD);
                            if (!clsVariablen.m_mprChipLeser.MprReaderFound)
                            {
                                this._MKD.KasseDaten.Chipleser = string.Empty;
                                WriteLog.WriteLogFileOM("Chipleser Microtronic wurde nicht gefunden");
                                ShowChipMessageBox("Chip-Reader von Microtronic wurde nicht gefunden!");
                                this.btnZwBon.Enabled = false;
                            }
                            break;
                        #endregion
                        #region ChipleserEvis
                        //chipleser evis
                        case "E":
                            clsVariablen.m_ChipEvis = new clsChipEvis(this._MKD.KasseDaten.ChipLeserCom, this._MKD.KasseDaten.ChipBaud, this._MKD.KasseDaten.ChipDatenBit, _MKD);
                            break;
                        #endregion
                        #region Chipleser Kaufmann
                        //chipleser kaufmann komponente  
                        case "Z":
                            clsVariablen.m_ChipKaufmann = new IKaufmannActiveXLeser.KaufmannMR1(this._MKD.KasseDaten.ChipLeserCom, clsVariablen.ChipNurUidlesen);

                            break;
                        #endregion
                        #region Chip Leser  Sipass
                        case "S":
                            clsVariablen.m_ChipSipass = new clsChipSipass(this._MKD.KasseDaten.ChipLeserCom, this._MKD.KasseDaten.ChipBaud, this._MKD.KasseDaten.ChipDatenBit, _MKD);
                            if (clsVariablen.m_ChipSipass != null)
                            {
                                clsVariablen.m_ChipSipass.ChipSipassEvent += new KassePelrivexChipSipassHandler(this.m_ChipSipass_ChipSipassEvent);
                                clsVariablen.m_ChipSipass.ChipSipassNoChipEvent += new EventHandler(this.m_ChipSipass_ChipSipassNoChipEvent);
                            }
                            break;
                        #endregion
                        #region informACR89QOT
                        case "F":

                            clsVariablen.informACR89QOT = new PelrivexKasseInformACRQOT.cInformARC89QOT(string.Empty, 0, clsVariablen.Workstation);

                            break;
                            #endregion

                    }//switch Chipleser
                }
                #endregion
                #endregion


                //starte chip
                #region starte chip
                #region tabelle ChipLeser
                switch (this._MKD.KasseDaten.Chipleser.Trim())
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
                        lblChip.Text = string.Empty;
                        lblGastname.Text = string.Empty;
                        lblGastKurz.Text = string.Empty;
                        lblChip.Text = "Kartenleser bereit";
                        break;
                    case "C":
                        this._MKD.KasseDaten.ChipPolling = true;
                        if (clsVariablen.Ordercard != null)
                            clsVariablen.Ordercard.StartReader();
                        break;
                    case "P":
                        this._MKD.KasseDaten.ChipPolling = true;

                        if (clsVariablen.NfcReader != null)
                            clsVariablen.NfcReader.StartReader();
                        break;
                    case "F":

                        lblChip.Text = "Quickleser bereit....";
                        this._MKD.KasseDaten.ChipPolling = true;

                        if (clsVariablen.informACR89QOT != null)
                            clsVariablen.informACR89QOT.StartReader();

                        break;
                    case "E":
                        if (clsVariablen.m_ChipEvis != null)
                            clsVariablen.m_ChipEvis.StartReader();
                        break;
                    case "Z":
                        if (clsVariablen.m_ChipKaufmann != null)
                            clsVariablen.m_ChipKaufmann.OpenReader();
                        break;
                    case "S":
                        this._MKD.KasseDaten.ChipPolling = true;

                        if (clsVariablen.m_ChipSipass != null)
                            clsVariablen.m_ChipSipass.StartReader();
                        break;
                }
                #endregion
                #endregion
                #region arbeitsbuttons
                {
                    //Buffer für Button-Klicks löschen
                    _clickBuffer = new List<Sysbytes.ControlLibrary.SBButton>();

                    //Farben setzen
                    this.oldColor = this.btnUmschalt.BackColor;
                    clsVariablen.IsPgmModus = false;
                    this.bPgm = false;
                    this.btnPGM.BackColor = this.btnWB.BackColor;
                    this.btnZoom.BackColor = this.btnWB.BackColor;
                    this.arNextSite = false; // Artikelsite one=false, two=true

                    this.iPosIndex = -1; //externer Ticketzähler 
                    this.InitDisplayButtons();
                }
                #endregion

                #region Fassungstisch
                if (this._MKD.KasseDaten.Tischnummer >= 99500 && this._MKD.KasseDaten.Tischnummer <= 99599)
                {
                    this.isFassungsTisch = true;
                    clsVariablen.BonierSparteButton = null;
                }
                else
                {
                    if (this.isFassungsTisch)
                        clsVariablen.BonierSparteButton = null;
                    this.isFassungsTisch = false;
                }
                #endregion

                #region Allgemeine Initialisierung
                isBonierungAktiv = false;
                isMBAktiv = false;
                isUpDown = false;
                this.isStornoAktiv = false;

                this.isChipAktiv = false;
                clsVariablen.isButtonAktiv = false;
                #endregion

                #region Fest Initialisieren..........
                if (clsVariablen.BonierSparteButton != null && clsVariablen.MerkeKartenzuordnung)
                {
                    if (this.isLoading)
                        this.isLoading = false;
                    this.NotRefreshPreis = true;
                    if (hashproSp.Count == 0) DisplaySparten(aktKarte, false);
                    NotRefreshPreis = false;
                    bsparte_Click((Object)clsVariablen.BonierSparteButton, new EventArgs());
                    //nur beim Einschalten des Bonierprogramms freigeben
                    //im loading true versezten, damit keine Funktionen ausgeführt werden
                    if (!this.isLoading)
                        this.isLoading = true;
                }
                else
                {
                    vglaktKarte = "";
                    DisplaySparten(aktKarte, false);
                }
                #endregion

                this.eingabeMenge = true;

                this.RefreshBonierteArtikel(false);
                this.txtEingabe.Text = "";
                this.lblEingabeOK.Text = "";
                if (this.isAenderungWasAktiv)
                {
                    this.isAenderungWasAktiv = false;
                    this.SetAenderungVisible(true);
                }

            }
            catch (Exception ex)
            {
                clsLogException logg = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("DboxBonieren_Load " + ex.Message);
            }
        }

        private void lstPositionen_ColumnWidthChanging(object sender, ColumnWidthChangingEventArgs e)
        {
            e.NewWidth = this.lstPositionen.Columns[e.ColumnIndex].Width;
            e.Cancel = true;
        }

        #region kein Resize nötig
        //hier spart man sich das doppelte Resize, weil beim Load nicht mehr die Vollbildgröße bekannt ist, hier aber schon
        private void DboxBonieren_Shown(object sender, System.EventArgs e)
        {
            if (_MKD.KasseDaten.Vollbild)
                this.WindowState = FormWindowState.Maximized;
            else
                this.WindowState = FormWindowState.Normal;

            #region Hintergrundmaske
            if (clsVariablen.Hintergrundmaske != null)
                clsVariablen.Hintergrundmaske.HideStartMaske();
            #endregion
            clsVariablen.FormBonierenH = this;
            //Pieps Flag
            this.isNullPressed = false;
            this.isClosingOK = false;
            try
            {
                this.txtEingabe.Focus();
                isWindowShown = true;
                aktTiPos = "00000";

                //Abfrage Kartenleser
                #region tabelle ChipLeser
                if (this._MKD.KasseDaten.ChipPolling)
                {
                    switch (this._MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "M":
                            this.btnZwBon.Enabled = false;
                            break;
                        //alt 
                        case "G":
                            btnZwBon.Enabled = true;
                            break;
                        //neu
                        case "B":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "C":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "P":
                            //NXPnFCreader
                            this.btnZwBon.Enabled = false;
                            break;
                        case "E":
                            //---------------------- Evis
                            this.btnZwBon.Enabled = false;
                            break;
                        case "Z":
                            //--------------- Kaufmann
                            this.btnZwBon.Enabled = false;
                            break;
                        case "S":
                            this.btnZwBon.Enabled = false;
                            break;
                        case "F":
                            if (clsVariablen.informACR89QOT != null)
                            {
                                //kartenfreigabe
                                clsVariablen.informACR89QOT.InformACRCardAvailableEvent += new PelrivexKasseInformACRQOT.cInformARC89QOT.KassePelrivexInformACRHandler(this.informACR89QOT_InformACRCardAvailableEvent);
                                //keine Karte
                                clsVariablen.informACR89QOT.InformACRNoCardEvent += new EventHandler(this.informACR89QOT_InformACRNoCardEvent);
                                //fehler
                                clsVariablen.informACR89QOT.InformACRCardError += new PelrivexKasseInformACRQOT.cInformARC89QOT.KassePelrivexInformACRHandler(this.informACR89QOT_InformACRCardError);
                                //transaktionsresultat
                                clsVariablen.informACR89QOT.InformACRNTransactionResult += new PelrivexKasseInformACRQOT.cInformARC89QOT.KassePelrivexInformACRHandler(this.informACR89QOT_InformACRNTransactionResult);

                            }
                            this.btnZwBon.Enabled = false;
                            break;
                    }
                }
                #endregion

                if (!isSizeSaved)
                {
                    isSizeSaved = true;
                    SizeOfPanelBeilKarte = pnBeilKarte.Size;
                    LocationOfPanelBeilKarte = pnBeilKarte.Location;
                    SizeOfbtnBeilagen = btnBeilagen.Size;
                    SizeOfbtnKarte = btnKarte.Size;
                    LocationOfbtnKarte = btnKarte.Location;
                    LocationOfbtnBeilage = btnBeilagen.Location;
                }

                if (!this.ListScaled)
                {
                    this.ListScaled = true;

                    if (this._MKD.KasseDaten.BonierzeilenGroß)
                    {
                        for (int i = 0; i < 7; i++)
                        {
                            if (i == 2)
                            {
                            }
                            else
                                this.lstPositionen.Columns[i].Width = (int)((double)this.lstPositionen.Columns[i].Width * this.scaleX);
                        }
                    }
                    else
                    {
                        for (int i = 0; i < this.lstPositionen.Columns.Count; i++)
                        {
                            this.lstPositionen.Columns[i].Width = (int)((double)this.lstPositionen.Columns[i].Width * this.scaleX);
                        }
                    }
                }

                #region Faktoren für CLientWidthstimmen

                clsVariablen.SqlHandlerForm = this;

                this._MKD.KasseDaten.XposForm1 = _MKD.KasseDaten.Xpos + this.pnArtikel.Location.X;
                this._MKD.KasseDaten.YposForm1 = _MKD.KasseDaten.Ypos + this.pnArtikel.Location.Y;
                #endregion
                this.BringToFront();

            }
            catch (Exception ex)
            {
                clsLogException logg = new clsLogException(ex, clsVariablen.Workstation);
            }
        }
        #endregion

        #endregion
        #region Informacers
        private void informACR89QOT_InformACRCardError(object o, PelrivexKasseInformACRQOT.KassePelrivexInformACRArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
        }

        private void informACR89QOT_InformACRNTransactionResult(object o, PelrivexKasseInformACRQOT.KassePelrivexInformACRArgs e)
        {
            if (_frmInform != null)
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
                //Farbe des Chipbuttons muss wieder normal werden da Vorgang nicht zu Ende geführt wurde
                _MKD.KasseDaten.IsChipButtonBoniersystem = true;
                KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
            }
        }

        private void informACR89QOT_InformACRCardAvailableEvent(object o, PelrivexKasseInformACRQOT.KassePelrivexInformACRArgs e)
        {
            if (e._status == 1)
            {
                this.isChipAktiv = true;  //verhindert Start Speedloader und NUllbjmelden
                _clickBuffer.Clear();       //offene Buttonklicks vor Einlesen löschen
                switch (this._MKD.KasseDaten.Chipleser.Trim())
                {
                    case "F":
                        if (clsVariablen.informACR89QOT != null)
                            clsVariablen.informACR89QOT.StoppReader();
                        break;
                }
                this.isChipPolling = true;

                //Generierung Chipdatei
                KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e._uebergabe, _MKD.WS);
                EventHandler SetOrdercard = new EventHandler(this.SetOrdercardText);
                if (this.InvokeRequired)
                    this.Invoke(SetOrdercard, new object[] { o, e });
                else
                {
                    lblChip.Text = "Kartendaten werden gelesen";
                }
            }
        }
        private void informACR89QOT_InformACRNoCardEvent(object sender, EventArgs e)
        {
            this.isChipPolling = false;
            EventHandler mySiPass = new EventHandler(SetInformACRNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(mySiPass, new object[] { sender, e });
            }
            else
                SetInformACRNoChipPresent(sender, e);
        }
        #endregion
        #region _nfcReader
        //NxP NFC Reader
        private void _nfcReader_CardRemoved(object sender, NFCReader.NFCReader.CustomEventArgs e)
        {
            this.isChipPolling = false;
            EventHandler mySiPass = new EventHandler(SetChipSipassNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(mySiPass, new object[] { sender, e });
            }
            else
                SetChipSipassNoChipPresent(sender, e);
        }
        private void _nfcReader_GetCardnumberEvent(object sender, NFCReader.NFCReader.CustomEventArgs e)
        {
            this.isChipAktiv = true;                //verhindert Start Speedloader und NUllbjmelden
            _clickBuffer.Clear();       //offene Buttonklicks vor Einlesen löschen
            //Chip Saldo übergeben
            clsChipDetails details = GetChipDetails(e.lCardNumber);
            //CRDSAL holen
            e.Chipsaldo = details.ISaldo;
            switch (this._MKD.KasseDaten.Chipleser.Trim())
            {
                //NXPnFCreader
                case "P":
                    if (clsVariablen.NfcReader != null)
                        clsVariablen.NfcReader.CloseReader();
                    break;

            }
            WriteLog.WriteLogMaske("NFC_Chip: " + e.Cardnumber);
            this.isChipPolling = true;

            //Genaerrung Chipdatei  mit Daten  
            if (clsVariablen.ConvertHexToNumber)
                KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e.Uebergabe_numeric, _MKD.WS);
            else
                KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e.Uebergabe, _MKD.WS);
            EventHandler SetOrdercard = new EventHandler(this.SetOrdercardText);
            if (this.InvokeRequired)
                this.Invoke(SetOrdercard, new object[] { sender, e });
            else
            {
                lblChip.Text = "Kartendaten werden gelesen";
            }
        }

        #endregion
        #region ordercardLeser
        private void _ordercard_OnOrderCardRemoved(object o, Ordercard.OrderCardEventArgs e)
        {
            this.isChipPolling = false;
            EventHandler mySiPass = new EventHandler(SetChipSipassNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(mySiPass, new object[] { o, e });
            }
            else
                SetChipSipassNoChipPresent(o, e);
        }

        private void _ordercard_OnOrderCardIDReceived(object o, Ordercard.OrderCardEventArgs e)
        {
            try
            {
                if (e.Status == 1)
                {
                    this.isChipAktiv = true;  //verhindert Start Speedloader und NUllbjmelden
                    _clickBuffer.Clear();       //offene Buttonklicks vor Einlesen löschen

                    //Chip Saldo übergeben
                    clsChipDetails details = GetChipDetails(e.OrderCardNumID);
                    //CRDSAL holen
                    e.Chipsaldo = details.ISaldo;

                    switch (this._MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "C":
                            if (clsVariablen.Ordercard != null)
                                clsVariablen.Ordercard.CloseReader();
                            break;

                    }
                    this.isChipPolling = true;

                    //Generierung Chipdatei
                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e.Uebergabe, _MKD.WS);
                    EventHandler SetOrdercard = new EventHandler(this.SetOrdercardText);
                    if (this.InvokeRequired)
                        this.Invoke(SetOrdercard, new object[] { o, e });
                    else
                    {
                        lblChip.Text = "Kartendaten werden gelesen";
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "_ordercard-OnOrdercardIDReceived", ex.Message, "DboxBonieren"));
                clsLogException logg = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        private void SetOrdercardText(object sender, System.EventArgs e)
        {
            lblChip.Text = "Kartendaten werden gelesen";
        }
        #endregion
        #region sipass responses
        //ChipgatAdvancedResponse
        private void m_gatadvanced_CardNotInReader(object sender, KassePelrivexGatWriter.KassePelrivexChipGATAdvancedArgs e)
        {
            EventHandler SiPass = new EventHandler(SetChipSipassNoChipPresent);
            if (this.InvokeRequired)
            {
                this.Invoke(SiPass, new object[] { sender, e });
            }
            else
                SetChipSipassNoChipPresent(sender, e);
        }
        //ChipgatAdvancedResponse
        private void m_gatadvanced_CardInReader(object sender, KassePelrivexGatWriter.KassePelrivexChipGATAdvancedArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    if (this.InvokeRequired)
                    {
                        KassePelrivexGatWriter.KassePelrivexChipGATAdvancedHandler SiPass = new KassePelrivexGatWriter.KassePelrivexChipGATAdvancedHandler(SetChipGatAdvancedButton);
                        this.Invoke(SiPass, new object[] { sender, e });
                    }
                    else
                        SetChipGatAdvancedButton(sender, e);
                }

            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-Event", ex.Message, "DboxBonieren"));
            }
        }

        //SiPassResponse
        private void m_ChipSipass_ChipSipassNoChipEvent(object sender, EventArgs e)
        {
            EventHandler SiPass = new EventHandler(SetChipSipassNoChipPresent);
            this.Invoke(SiPass, new object[] { sender, e });
        }

        /// <summary>
        /// gilt für alle kartenleserArten
        /// </summary>
        /// <param name="o"></param>
        /// <param name="e"></param>
        private void SetChipSipassNoChipPresent(object o, EventArgs e)
        {

            if (!btnZwBon.Enabled)
            {
                //wichtig bei Chip
                lblChip.Text = string.Empty;
                lblGastname.Text = string.Empty;
                lblGastKurz.Text = string.Empty;
                lblChip.Text = "Kartenleser bereit";
            }
        }
        private void SetInformACRNoChipPresent(object o, EventArgs e)
        {
            if (!btnZwBon.Enabled)
            {
                //wichtig bei Chip
                lblChip.Text = string.Empty;
                lblGastname.Text = string.Empty;
                lblGastKurz.Text = string.Empty;
                lblChip.Text = "Quickleser bereit";
            }
        }
        //ChipSipassResponse
        private void m_ChipSipass_ChipSipassEvent(object o, KassePelrivexChipSipassArgs e)
        {
            try
            {
                if (e._status == 1)
                {

                    KassePelrivexChipSipassHandler SiPass = new KassePelrivexChipSipassHandler(SetChipSiPassButton);
                    this.Invoke(SiPass, new object[] { o, e });
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-Event", ex.Message, "DboxBonieren"));
            }
        }

        // ChipGatResponse
        private void SetChipGatAdvancedButton(object sender, KassePelrivexGatWriter.KassePelrivexChipGATAdvancedArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    _clickBuffer.Clear();       //offene Buttonklicks vor Einlesen löschen
                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e._uebergabe, this._MKD.WS);
                    lblChip.Text = "Kartendaten werden gelesen";
                    EventHandler SetOrdercard = new EventHandler(this.SetOrdercardText);
                    if (this.InvokeRequired)
                        this.Invoke(SetOrdercard, new object[] { sender, e });
                    else
                    {
                        lblChip.Text = "Kartendaten werden gelesen";
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-SetChipGATAdvanced", ex.Message, "DboxBonieren"));
                clsLogException logg = new clsLogException(ex, clsVariablen.Workstation);
            }
        }
        
        //SipassResponse
        private void SetChipSiPassButton(object sender, KassePelrivexChipSipassArgs e)
        {
            try
            {
                if (e._status == 1)
                {
                    this.isChipAktiv = true;  //verhindert Start Speedloader und NUllbjmelden
                    _clickBuffer.Clear();       //offene Buttonklicks vor Einlesen löschen
                    switch (this._MKD.KasseDaten.Chipleser.Trim())
                    {
                        case "S":
                            if (clsVariablen.m_ChipSipass != null)
                                clsVariablen.m_ChipSipass.StopPolling();
                            break;
                    }
                    this.isChipPolling = true;

                    //Genaerrung Chipdatei  mit Daten  
                    KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", e._uebergabe, _MKD.WS);
                    EventHandler SetOrdercard = new EventHandler(this.SetOrdercardText);
                    if (this.InvokeRequired)
                        this.Invoke(SetOrdercard, new object[] { sender, e });
                    else
                    {
                        lblChip.Text = "Kartendaten werden gelesen";
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "m_ChipSipass-SetChipSipassButton", ex.Message, "DboxBonieren"));
                clsLogException logg = new clsLogException(ex, clsVariablen.Workstation);
            }
        }
        #endregion
        //Keytaste Zeug
        #region alle Keys

        private void keyboardhook_KeyUp(object sender, KeyEventArgs e)
        {
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS))
                return;
            if (this.isBonierungAktiv || this.isStornoAktiv || this.isUpDown || this.isPreiseRefreshAktiv || this.isLoading)
                return;
            if (!keyboardhook.IsStarted)
                return;
            if (e.KeyCode == Keys.F6)
            {
                keyboardhook.Stop();
                btnSto_Click(btnSto, new EventArgs());
            }
            if(e.KeyCode == Keys.Escape)
            {
                keyboardhook.Stop();
                btnPushButton_Click(btnAbmelden, new EventArgs());
            }
            if (e.KeyCode == Keys.F9)
            {
                btnPushButton_Click(btnZwBon, new EventArgs());
                keyboardhook.Start();
            }
            //schlußrechnung
            if (e.KeyCode == Keys.F4)
            {
                if (!e.Alt)
                {
                    keyboardhook.Stop();
                    btnPushButton_Click(btnWB, new EventArgs());
                }
                else
                    keyboardhook.Start();
            }
            if (e.KeyCode == Keys.F3)
            {
                keyboardhook.Stop();
                btnPushButton_Click(btnSplt, new EventArgs());
            }
            if (e.KeyCode == Keys.F2)
            {
                keyboardhook.Stop();
                btnPushButton_Click(btnRE, new EventArgs());
            }
        }

        private void keyboardhook_KeyDown(object sender, KeyEventArgs e)
        {
        }
        #endregion

        #region bereits ausgeliagerte Designer Boniersystem
        private void SetDisplayButtonsVisible()
        {
            this.btnTi.Visible = false;
            this.btnTi2.Visible = false;
            this.btnRetr.Visible = false;
            this.btnEdit.Visible = false;
            this.btnBeilagen.Visible = false;
            this.btnKarte.Enabled = false;
            this.btnRE.Visible = false;
            this.btnRechnung2.Visible = false;
            this.btnWB.Visible = false;
            this.btnBarNormal.Visible = false;
            this.btnSplt.Visible = false;
            this.btnZwBon.Visible = false;
            this.btnSto.Visible = false;
            this.btnRabatt.Visible = false;
            this.btnBestellvorschlag.Visible = false;
            #region tableLayout6
            this.btnCC.Visible = false;
            this.btnBK.Visible = false;
            this.btnSammeln.Visible = false;
            this.btnPGM.Visible = false;
            #endregion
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
            this.btnRechnung2.Visible = false;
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

        #endregion


    }
}
