/*
 * Runs one card terminal operation through the shared clsVariablen.PepperHandler in a small dialog
 * and reports the outcome with KassePelrivexFilePCOM.WriteKasseFile. The constructor chosen sets
 * the mode: a payment built from a delimited parameter string, a read-only display of the card
 * data of the last transaction, or an end-of-day journal run. In payment mode the Shown handler
 * starts the background worker, whose DoWork calls StartAbbuchung; the result is posted back to
 * TrxSuccess or TrxUnSuccess, and RunWorkerCompleted sets peppercompleted and shows OK, so the
 * next OK press writes "OK" or "F" and closes. The form refuses to close unless isClosingOK is set
 * just before Close, and it turns the device's lock timer off while open and back on at a
 * permitted close.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using KassePelrivexBoniersystem;
using PelrivexKasse;
using Klik.Windows.Forms.SizeLib.v3;
using MaskeEFTPepper;
namespace KassePelrivexBoniersystem
{
    public partial class frmShowDboxPepper : Form
    {
        #region Variablen
        /// <summary>
        /// Gate read by frmShowDboxHks_FormClosing: a close goes through only if this was set to
        /// true first, and the handler resets it to false afterwards, so every Close call needs it
        /// set again.
        /// </summary>
        private bool isClosingOK = false;
        /// <summary>
        /// Device passed in by each parameterized constructor; its KasseDaten supplies the lock
        /// timer and its WS is passed to WriteKasseFile.
        /// </summary>
        private PelrivexKasseDevice _MKD;
        /// <summary>
        /// When true in end-of-day mode, OK stays hidden, Shown starts the run by itself, and a
        /// successful run confirms and closes without a key press.
        /// </summary>
        private bool isAutoEod = false;
        /// <summary>
        /// Transaction code from the first field of param and passed to EftTrx; a parsed 20 is
        /// rewritten to 60 in the constructor.
        /// </summary>
        private ushort trxType = 0;
        /// <summary>
        /// Set to 0 and passed unchanged to EftTrx.
        /// </summary>
        private ushort trackpresence = 0;
        /// <summary>
        /// Amount text with its leading zeros stripped, e.g. "000012.50" becomes "12.50" and "0000"
        /// becomes an empty string.
        /// </summary>
        private string betrag;
        private string vorz;
        private string waehrung;

        /// <summary>
        /// Reference number from the fifth field; when not empty it is shown on the form, and it is
        /// always passed to EftTrx.
        /// </summary>
        private string trxRefNbrIn;
        /// <summary>
        /// Optional sixth field of param; empty when only five fields arrive.
        /// </summary>
        private string cardinformation;

        /// <summary>
        /// Mode flags: peppertrxok is set by the display constructor, peppereod by the end-of-day
        /// constructor, and neither in payment mode; peppercompleted marks that terminal work is
        /// finished, which turns button3_Click from starting work into confirming it.
        /// </summary>
        private bool peppertrxok = false;
        private bool peppereod = false;
        private bool peppercompleted = false;
        /// <summary>
        /// Outcome flags set by TrxSuccess, TrxUnSuccess, EftEodSuccess and EftEodUnSuccess, read
        /// and cleared in button3_Click, and cleared again in Load.
        /// </summary>
        private bool trxOK = false;
        private bool trxNotOK = false;
        private bool eftEodNotSuccessful = false;
        private bool eftEodSuccessful = false;
        #endregion

        /// <summary>
        /// Used with BeginInvoke so the result handlers run on the UI thread when StartAbbuchung is
        /// called from the background worker thread.
        /// </summary>
        private delegate void PepperTrxSuccessDelegate();
        private delegate void PepperTrxUnSuccessDelegate();

        #region Konstruktur
        /// <summary>
        /// Builds the controls and applies clsHelpFunc.ResizeForms; every other constructor chains
        /// here before it touches the labels.
        /// </summary>
        public frmShowDboxPepper()
        {
            InitializeComponent();
            clsHelpFunc.ResizeForms(this);
        }

        /// <summary>
        /// Payment mode: param is split by SplittStringData into type, sign, amount, currency,
        /// reference and an optional card information field. A non-numeric type or fewer than five
        /// fields throws, and the catch only shows a message box, leaving the form partly filled.
        /// </summary>
        public frmShowDboxPepper(PelrivexKasseDevice mkd, string param)
            : this()
        {
            try
            {
                _MKD = mkd;
                _MKD.KasseDaten.FormBringToFront = this;
                if (_MKD.KasseDaten.SchlossAktiviert)
                {
                    // Stays off while the dialog is open; frmShowDboxHks_FormClosing switches it
                    // back on at a permitted close.
                    _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                }
                this.StartPosition = FormStartPosition.CenterParent;

                lblText1.Text = string.Empty;
                lblText2.Text = string.Empty;
                lblText3.Text = string.Empty;
                lblText4.Text = string.Empty;
                lblText5.Text = string.Empty;
                lblText6.Text = string.Empty;
                lblText7.Text = string.Empty;

                lblInfo1.Text = string.Empty;
                lblInfo2.Text = string.Empty;
                lblInfo3.Text = string.Empty;
                lblInfo4.Text = string.Empty;
                lblInfo5.Text = string.Empty;
                lblInfo6.Text = string.Empty;
                lblInfo7.Text = string.Empty;
                string[] werte = clsHelpFunc.SplittStringData(param);


                // ushort.Parse throws on text that is empty, negative, non-numeric or above 65535;
                // the catch below handles it.
                trxType = ushort.Parse(werte[0].Trim());
                trackpresence = 0;
                this.betrag = werte[2].Trim();
                this.betrag = betrag.TrimStart(new char[] { '0' });
                this.vorz = werte[1].Trim();
                this.waehrung = werte[3].Trim();
                this.trxRefNbrIn = werte[4].Trim();
                // GetLength(0) of this one-dimensional array is its element count, so the sixth
                // field is read only when it exists.
                if (werte.GetLength(0) > 5)
                    this.cardinformation = werte[5].Trim();
                else
                    this.cardinformation = string.Empty;
                // A code other than 10, 20, 60 or 70 leaves lblText1 empty but is still sent to
                // the terminal as it is; 20 is labelled as a credit on invoice yet sent as 60.
                switch (trxType)
                {
                    case 10: lblText1.Text = "Abbuchung";
                        break;
                    case 20: trxType = 60;
                        lblText1.Text = "Gutschrift auf Rechnung";
                        break;
                    case 60: lblText1.Text = "Gutschrift";
                        break;
                    case 70: lblText1.Text = "TIP";
                        break;
                }
                lblText1.ForeColor = System.Drawing.Color.Red;

                lblText3.Text = "Betrag";
                // The stripped amount is formatted by GetFormatedDouble2 for display only; EftTrx
                // gets the unformatted text.
                lblInfo3.Text = clsHelpFunc.GetFormatedDouble2(this.betrag);
                lblText4.Text = "Währung";
                lblInfo4.Text = this.waehrung;
                if (!string.IsNullOrEmpty(trxRefNbrIn))
                {
                    lblText5.Text = "Referenznummer";
                    lblInfo5.Text = this.trxRefNbrIn;
                }
                this.BackColor = clsVariablen.littleFormsColor;
                // Both buttons start hidden in payment mode; OK appears only from
                // RunWorkerCompleted, so the user cannot confirm before a result exists.
                btnCancel.Visible = false;
                btnOK.Visible = false;
            }
            catch (Exception es)
            {
                MessageBox.Show("frmShowDboxHks " + es.Message);
            }
        }

        /// <summary>
        /// Display mode: shows fields of PepperHandler.Cardinfo from the last transaction. The
        /// peppertrxok flag is set to true whatever the bool argument holds. Because
        /// peppercompleted and peppereod stay false, pressing OK writes "OK" with
        /// clsVariablen.Workstation and closes.
        /// </summary>
        public frmShowDboxPepper(PelrivexKasseDevice mkd, string param, bool peppertrxok)
            : this()
        {
            try
            {
                this.peppertrxok = true;
                _MKD = mkd;
                _MKD.KasseDaten.FormBringToFront = this;
                if (_MKD.KasseDaten.SchlossAktiviert)
                {
                    _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                }
                this.StartPosition = FormStartPosition.CenterParent;

                lblText1.Text = string.Empty;
                lblText2.Text = string.Empty;
                lblText3.Text = string.Empty;
                lblText4.Text = string.Empty;
                lblText5.Text = string.Empty;
                lblText6.Text = string.Empty;
                lblText7.Text = string.Empty;

                lblInfo1.Text = string.Empty;
                lblInfo2.Text = string.Empty;
                lblInfo3.Text = string.Empty;
                lblInfo4.Text = string.Empty;
                lblInfo5.Text = string.Empty;
                lblInfo6.Text = string.Empty;
                lblInfo7.Text = string.Empty;

               lblText1.Text = "CardType";
               lblInfo1.Text = clsVariablen.PepperHandler.Cardinfo.SzCardType;
               lblText2.Text = "CardName";
               lblInfo2.Text = clsVariablen.PepperHandler.Cardinfo.SzCardName;
                lblText3.Text = "CardNumber";
                lblInfo3.Text = clsVariablen.PepperHandler.Cardinfo.SzCardNbr;
               lblText4.Text = "CardExp";
               lblInfo4.Text = clsVariablen.PepperHandler.Cardinfo.SzCardExpDate;
               lblText5.Text = "TrxRefNbr";
               lblInfo5.Text = clsVariablen.PepperHandler.Cardinfo.SzTrxRefNbrOut;
               lblText6.Text = "Transaktions Datum und Zeit";
               lblInfo6.Text = clsVariablen.PepperHandler.Cardinfo.SzTrxDate + " " + clsVariablen.PepperHandler.Cardinfo.SzTrxTime;
               lblText7.Text = "ReferalText";
               lblInfo7.Text = clsVariablen.PepperHandler.Cardinfo.SzReferalText;

                this.BackColor = clsVariablen.littleFormsColor;
                btnCancel.Visible = false;
                btnOK.Visible = true;
            }
            catch (Exception es)
            {
                MessageBox.Show("frmShowDboxHks " + es.Message);
            }
        }

        /// <summary>
        /// End-of-day mode: peppereod alone decides the mode, the value of eod is not read. Cancel
        /// is visible in both manual and automatic runs; OK is shown only for a manual run.
        /// </summary>
        public frmShowDboxPepper(PelrivexKasseDevice mkd, bool eod, bool automatisch)
            : this()
        {
            try
            {
                this.isAutoEod = automatisch;
                this.peppertrxok = false;
                this.peppereod = true;
                    
                _MKD = mkd;
                _MKD.KasseDaten.FormBringToFront = this;
                if (_MKD.KasseDaten.SchlossAktiviert)
                {
                    _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                }
                this.StartPosition = FormStartPosition.CenterParent;

                lblText1.Text = string.Empty;
                lblText2.Text = string.Empty;
                lblText3.Text = string.Empty;
                lblText4.Text = string.Empty;
                lblText5.Text = string.Empty;
                lblText6.Text = string.Empty;
                lblText7.Text = string.Empty;

                lblInfo1.Text = string.Empty;
                lblInfo2.Text = string.Empty;
                lblInfo3.Text = string.Empty;
                lblInfo4.Text = string.Empty;
                lblInfo5.Text = string.Empty;
                lblInfo6.Text = string.Empty;
                lblInfo7.Text = string.Empty;

                lblInfo1.Text = "Tagesjournal drucken?";
                lblInfo2.Text = "Bitte OK drücken um zu beginnen";

                this.BackColor = clsVariablen.littleFormsColor;
                btnCancel.Visible = true;

                if(!isAutoEod)
                    btnOK.Visible = true;
            }
            catch (Exception es)
            {
                MessageBox.Show("frmShowDboxHks " + es.Message);
            }
        }
        #endregion

        /// <summary>
        /// Cancel writes "C" with clsVariablen.Workstation and opens the closing gate before Close.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
            isClosingOK = true;
            this.Close();
        }

        /// <summary>
        /// Works in two phases. Before peppercompleted is set, it starts the end-of-day run or, in
        /// display mode, writes "OK" and closes. After it is set, it reports by the flags and
        /// closes; e.g. a successful payment writes "OK" with PepperHandler.Uebergabe and WS, then
        /// sends EftUtilityConfirmation.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            if (peppercompleted)
            {
                if (trxOK)
                {
                    KassePelrivexFilePCOM.WriteKasseFile("OK", clsVariablen.PepperHandler.Uebergabe, _MKD.WS);
                    try
                    {
                        // An exception from the confirmation is swallowed, so the dialog still
                        // closes after the success file is written.
                        clsVariablen.PepperHandler.EftUtilityConfirmation();
                    }
                    catch 
                    { }
                }
                else
                {
                    if (trxNotOK)
                    {
                        KassePelrivexFilePCOM.WriteKasseFile("F", clsVariablen.PepperHandler.ErrorMessage, _MKD.WS);
                    }
                }
                // Checked separately from the transaction flags; in payment mode both end-of-day
                // flags stay false and nothing is written here.
                if (eftEodNotSuccessful)
                {
                    KassePelrivexFilePCOM.WriteKasseFile("F", clsVariablen.PepperHandler.ErrorMessage, _MKD.WS);
                    lblInfo5.Text = "EFT TerminalJournal wurde abgebrochen";
                }
                else
                {
                    if (eftEodSuccessful)
                    {
                        lblInfo5.Text = "Eft TerminalJournal erfolgreich ausgeführt";
                        KassePelrivexFilePCOM.WriteKasseFile("OK", _MKD.WS);
                    }
                }
                trxOK = false;
                trxNotOK = false;
                eftEodSuccessful = false;
                eftEodNotSuccessful = false;
                isClosingOK = true;
                this.Close();
            }
            else
            {
                if (peppereod)
                {
                    lblInfo1.Text = "Bitte warten Tagesjournal wird gedruckt...";
                    // CloseEft returns true both after a successful close and when the terminal is
                    // not in EftWaiting; on false, "F" is written with the handler's error
                    // message, or an empty string when there is no handler, and the form closes.
                    if (!CloseEft())
                    {
                        KassePelrivexFilePCOM.WriteKasseFile("F", clsVariablen.PepperHandler != null ? clsVariablen.PepperHandler.ErrorMessage : string.Empty, _MKD.WS);
                        lblInfo5.Text = "EFT TerminalJournal wurde abgebrochen";
                        isClosingOK = true;
                        this.Close();
                        return;
                    }
                    // Lets the "please wait" text paint before the blocking calls below.
                    Application.DoEvents();
                    btnOK.Visible = false;
                    btnCancel.Visible = false;
                    // StartEod runs synchronously on the UI thread, so its result handlers run
                    // directly; in automatic mode EftEodSuccess calls button3_Click again, which
                    // writes the result and calls Close, and the lines below still run after
                    // StartEod returns.
                    StartEod();
                    lblInfo3.Text = clsVariablen.PepperHandler.DisplayText;
                    System.Threading.Thread.Sleep(2000);
                    // Reopens the terminal only if its state is EftOpenOnly, so later transactions
                    // find it open.
                    OpenEft();
                }
                else
                {
                    KassePelrivexFilePCOM.WriteKasseFile("OK", clsVariablen.Workstation);
                    isClosingOK = true;
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Resets the closing gate, then branches on mode: automatic end-of-day presses OK in code,
        /// display mode shows OK, and payment mode starts the worker and the timer.
        /// </summary>
        private void frmShowDboxHks_Shown(object sender, EventArgs e)
        {
            this.isClosingOK = false;
            this.BringToFront();
            if (peppereod)
            {
                if (isAutoEod)
                    button3_Click(sender, e);
            }
            else
                if (peppertrxok)
                {
                    btnOK.Visible = true;
                }
                else
                {
                    this.backgroundWorker1.RunWorkerAsync();
                    this.timer1.Enabled = true;
                }
        }

        #region FormHelperFunktion
        /// <summary>
        /// Cancels any close not preceded by setting isClosingOK, including one from the window
        /// system; the gate reset and timer stop run whether or not the close is cancelled.
        /// </summary>
        private void frmShowDboxHks_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!isClosingOK)
                e.Cancel = true;
            else
            {
                if (_MKD.KasseDaten.SchlossAktiviert)
                {
                    _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
                }
            }
            isClosingOK = false;
            this.timer1.Enabled = false;
        }
        #endregion
        #region PepperFunktionen
        /// <summary>
        /// Clears the outcome flags before Shown can start any terminal work.
        /// </summary>
        private void frmShowDboxPepper_Load(object sender, EventArgs e)
        {
            trxOK = false;
            trxNotOK = false;
            eftEodSuccessful = false;
            eftEodNotSuccessful = false;
        }
        #region ExecutedFunction
        /// <summary>
        /// Runs on the worker thread and needs a handler with driver OK and an open terminal. In
        /// EftWaiting it sends the requested transaction; in EftAuthorized it sends type 0 with
        /// amount "0" in EUR, or CHF when clsVariablen.schweiz is set; any other state reports
        /// failure. Every result is posted to the UI thread.
        /// </summary>
        private void StartAbbuchung()
        {
            try
            {
                if (clsVariablen.PepperHandler != null)
                {
                    if (clsVariablen.PepperHandler.EftTreiberOK && clsVariablen.PepperHandler.IseftOpen)
                    {
                        EftStateMachine eftZustand = clsVariablen.PepperHandler.EftUtilityState();
                        if (eftZustand == EftStateMachine.EftWaiting)
                        {
                            if (clsVariablen.PepperHandler.EftTrx(betrag, waehrung, trackpresence, trxRefNbrIn, trxType, cardinformation))
                            {
                                if (this.InvokeRequired)
                                    this.BeginInvoke(new PepperTrxSuccessDelegate(this.TrxSuccess));
                                else
                                    this.TrxSuccess();
                            }
                            else
                            {
                                if (this.InvokeRequired)
                                    this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.TrxUnSuccess));
                                else
                                    this.TrxUnSuccess();
                            }
                        }
                        else
                        {
                            if (eftZustand == EftStateMachine.EftAuthorized)
                            {
                                string waehrung1 = "EUR";
                                if (clsVariablen.schweiz)
                                    waehrung1 = "CHF";
                                if (!clsVariablen.PepperHandler.EftTrx("0", waehrung1 , trackpresence, trxRefNbrIn, 0,cardinformation))
                                {
                                    if (this.InvokeRequired)
                                        this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.TrxUnSuccess));
                                    else
                                        this.TrxUnSuccess();
                                }
                                else
                                {
                                    if (this.InvokeRequired)
                                        this.BeginInvoke(new PepperTrxSuccessDelegate(this.TrxSuccess));
                                    else
                                        this.TrxSuccess();
                                }
                            }
                            else
                            {
                                if (this.InvokeRequired)
                                    this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.TrxUnSuccess));
                                else
                                    this.TrxUnSuccess();
                            }
                        }
                    }
                    else
                    {
                        // An unopened terminal is opened and the method calls itself to start
                        // again; the recursive call then checks the state afresh.
                        if (!clsVariablen.PepperHandler.IseftOpen)
                        {
                            if (clsVariablen.PepperHandler.EftOpen())
                            {
                                StartAbbuchung();
                                return;
                            }
                            else
                            {
                                if (this.InvokeRequired)
                                    this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.TrxUnSuccess));
                                else
                                    this.TrxUnSuccess();
                            }
                        }
                        // Reached when the driver is not OK or opening failed; the catch reports
                        // failure, so after a failed open TrxUnSuccess is posted a second time,
                        // setting the same flag and text.
                        throw new Exception();
                    }
                }
                else
                    throw new Exception();
            }
            catch (Exception es)
            {
                if (this.InvokeRequired)
                    this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.TrxUnSuccess));
                else
                    this.TrxUnSuccess();
            }
        }

        /// <summary>
        /// Needs a handler with driver OK but does not check whether the terminal is open; called
        /// from button3_Click on the UI thread, so InvokeRequired is false and the handlers run
        /// directly.
        /// </summary>
        private void StartEod()
        {
            try
            {
                if (clsVariablen.PepperHandler != null)
                {
                    if (clsVariablen.PepperHandler.EftTreiberOK)
                    {
                        if (clsVariablen.PepperHandler.EftEodJournal())
                        {
                            if (this.InvokeRequired)
                                this.BeginInvoke(new PepperTrxSuccessDelegate(this.EftEodSuccess));
                            else
                                this.EftEodSuccess();
                        }
                        else
                        {
                            if (this.InvokeRequired)
                                this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.EftEodUnSuccess));
                            else
                                this.EftEodUnSuccess();
                        }
                    }
                    else
                        throw new Exception();
                }
                else
                    throw new Exception();
            }
            catch (Exception es)
            {
                if (this.InvokeRequired)
                    this.BeginInvoke(new PepperTrxUnSuccessDelegate(this.EftEodUnSuccess));
                else
                    this.EftEodUnSuccess();
            }
        }

        /// <summary>
        /// Returns true after a successful EftClose or when the state is not EftWaiting, and false
        /// when there is no handler, the driver is not OK, or EftClose fails.
        /// </summary>
        private bool CloseEft()
        {
            if (clsVariablen.PepperHandler != null)
            {
                if (clsVariablen.PepperHandler.EftTreiberOK)
                {
                    if (clsVariablen.PepperHandler.EftUtilityState() == EftStateMachine.EftWaiting)
                    {
                        if (clsVariablen.PepperHandler.EftClose())
                        { return true; }
                        return false;
                    }
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Counterpart of CloseEft: opens only from the EftOpenOnly state and returns true for any
        /// other state once the driver is OK.
        /// </summary>
        private bool OpenEft()
        {
            if (clsVariablen.PepperHandler != null)
            {
                if (clsVariablen.PepperHandler.EftTreiberOK)
                {
                    if (clsVariablen.PepperHandler.EftUtilityState() == EftStateMachine.EftOpenOnly)
                    {
                        if (clsVariablen.PepperHandler.EftOpen())
                        { return true; }
                        return false;
                    }
                    return true;
                }
            }
            return false;
        }
        #endregion
        #region TrxKommunikation
        /// <summary>
        /// Runs on the UI thread; the flag it sets makes the later OK press write "OK" and send the
        /// confirmation.
        /// </summary>
        private void TrxSuccess()
        {
            lblInfo5.Text = "Transaktion erfolgreich ";
            trxOK = true;
            Application.DoEvents();
        }

        /// <summary>
        /// Sets the flag that makes the later OK press write "F" with PepperHandler.ErrorMessage.
        /// </summary>
        private void TrxUnSuccess()
        {
            trxNotOK = true;
            lblInfo5.Text = "Transaktion wurde abgebrochen";
        }

        /// <summary>
        /// In automatic mode it marks the run finished and calls button3_Click at once, which
        /// writes "OK" with WS and closes; in manual mode it shows OK and waits for the user.
        /// </summary>
        private void EftEodSuccess()
        {
            if (isAutoEod)
            {
                peppercompleted = true;
                eftEodSuccessful = true;
                lblInfo2.Text = "Auswertung beendet";
                Application.DoEvents();
                button3_Click(new object(), new EventArgs());
            }
            else
            {
                eftEodSuccessful = true;
                btnOK.Visible = true;
                peppercompleted = true;
                lblInfo2.Text = "Auswertung beendet";
                Application.DoEvents();
            }
        }

        /// <summary>
        /// Both branches do the same: the run is marked finished and OK is shown, so even an
        /// automatic run needs a key press to write "F" and close.
        /// </summary>
        private void EftEodUnSuccess()
        {
            if (isAutoEod)
            {
                peppercompleted = true;
                btnOK.Visible = true;
                eftEodNotSuccessful = true;
                Application.DoEvents();
            }
            else
            {
                peppercompleted = true;
                btnOK.Visible = true;
                eftEodNotSuccessful = true;
                Application.DoEvents();
            }
        }
        #endregion
        #region BackgroundWorker
        /// <summary>
        /// End-of-day work is started from button3_Click, not here, so only payments run on the
        /// worker thread.
        /// </summary>
        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            if (peppereod)
            {
            }
            else
            {
                StartAbbuchung();
            }
        }
        #endregion
        /// <summary>
        /// Runs on the UI thread after StartAbbuchung returns; marks the work finished and shows
        /// OK, turning the next OK press into the confirmation.
        /// </summary>
        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            peppercompleted = true;
            btnOK.Visible = true;
        }
        #endregion
        #region Timer und dgl
        /// <summary>
        /// Fires every 1000 ms from Shown in payment mode until FormClosing disables it; its body
        /// is empty.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Asks the handler for its status and writes GetStatusTextFromStatusCode to lblInfo7,
        /// going through Invoke and SetText when called off the UI thread; both outcomes of
        /// EftStatus show the same text.
        /// </summary>
        private void EftStatus()
        {
            if (clsVariablen.PepperHandler.EftStatus())
            {
                if (lblInfo7.InvokeRequired)
                {
                    SetTextCallbackDelegate d = new SetTextCallbackDelegate(SetText);
                    this.Invoke(d, new object[] { clsVariablen.PepperHandler.GetStatusTextFromStatusCode() });
                }
                else
                    lblInfo7.Text = clsVariablen.PepperHandler.GetStatusTextFromStatusCode();
            }
            else
            {
                if (lblInfo7.InvokeRequired)
                {
                    SetTextCallbackDelegate d = new SetTextCallbackDelegate(SetText);
                    this.Invoke(d, new object[] { clsVariablen.PepperHandler.GetStatusTextFromStatusCode() });
                }
                else
                    lblInfo7.Text = clsVariablen.PepperHandler.GetStatusTextFromStatusCode();
            }
        }
        /// <summary>
        /// Signature used with Invoke so SetText updates lblInfo7 on the UI thread.
        /// </summary>
        private delegate void SetTextCallbackDelegate(string text);
        private void SetText(string text)
        {
            lblInfo7.Text = text;
        }
        #endregion
    }
}
