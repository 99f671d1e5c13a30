/*
 * Shows a small dialog while an NFC reader on a serial port waits for a card, and turns the
 * driver's read callbacks into this form's own events, each carrying a CustomEventArgs. The
 * one-argument constructor creates the driver in default mode and hooks most handlers later in
 * Load. The two-argument constructor sets isTypP, creates the driver in its other mode and hooks
 * every handler at once. In default mode a read first closes the form through EndThread and then
 * raises GetCardnumberEvent, so one card ends the dialog. In TypP mode reads raise
 * GetCardnumberEventTypP and the form stays open; Retval and Error record driver errors for the
 * caller.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GALVONIA.OrdercardLibrary;
using System.Globalization;
using GALVONIA.OrdercardLibrary.EventArguments;
using System.IO.Ports;

namespace NFCReader
{
    public partial class NFCReader : Form
    {
        /// <summary>
        /// Raised in default mode only; by the time handlers run the form is already closed and the
        /// driver handlers detached.
        /// </summary>
        public event EventHandler<CustomEventArgs> GetCardnumberEvent;
        /// <summary>
        /// Raised for every ordercard or ISO card read in TypP mode, without closing the form.
        /// </summary>
        public event EventHandler<CustomEventArgs> GetCardnumberEventTypP;
        /// <summary>
        /// Raised by StartReader with card number "0" before the reader starts.
        /// </summary>
        public event EventHandler<CustomEventArgs> CardRemoved;

        /// <summary>
        /// Stays null if the driver constructor throws; EndThread, the finalizer and Load check for
        /// that.
        /// </summary>
        private OrdercardDriverNFC2 _nfcDriver;
        
        /// <summary>
        /// "C" until the driver's Error event fires, then "E"; nothing here sets it back.
        /// </summary>
        public string Retval = "C";
        public string Error = "";

        /// <summary>
        /// Cached delegates passed to Invoke so ShowMessage and EndThread can re-run themselves on
        /// the UI thread when a driver callback arrives on another thread.
        /// </summary>
        private ShowMessageCallback showMessageDelegate = null;
        private EndCallback endDelegate = null;
        private delegate void EndCallback();
        private delegate void ShowMessageCallback(string message);
        /// <summary>
        /// Set only by the two-argument constructor; picks which read event is raised and whether
        /// Load hooks handlers.
        /// </summary>
        private bool isTypP = false;

        public NFCReader(string comport)
        {
            string nfcport = "";
            // The controls must exist before the Initialized handler can write to lblStatus.
            InitializeComponent();

            try
            {
                showMessageDelegate = new ShowMessageCallback(ShowMessage);
                endDelegate = new EndCallback(EndThread);

                // A bare number such as "3" becomes "COM3"; a value already starting with "COM" is
                // used unchanged.
                if (!comport.StartsWith("COM"))
                {
                    nfcport = "COM" + comport;
                }
                else
                    nfcport = comport;

                _nfcDriver = new OrdercardDriverNFC2(nfcport,false);
                // Only Initialized is hooked here; read, error and removal handlers are hooked in
                // NFCReader_Load for this mode.
                _nfcDriver.Initialized += new OrdercardDriverNFC2.InitializedEvent(_nfcDriver_Initialized);
            }
            catch (Exception NFCReaderProblem)
            {
                MessageBox.Show("Fehler NFCReader: " + NFCReaderProblem.Message);
            }
        }

        /// <summary>
        /// Only the choice of this overload matters: typ itself is never read.
        /// </summary>
        public NFCReader(string comport,string typ)
        {
            string nfcport = "";
            isTypP = true;
            InitializeComponent();

            try
            {
                showMessageDelegate = new ShowMessageCallback(ShowMessage);
                endDelegate = new EndCallback(EndThread);
                
                if (!comport.StartsWith("COM"))
                {
                    nfcport = "COM" + comport;
                }
                else
                    nfcport = comport;

                _nfcDriver = new OrdercardDriverNFC2(nfcport,true);
                _nfcDriver.Initialized += new OrdercardDriverNFC2.InitializedEvent(_nfcDriver_Initialized);
                // ChecksumError is hooked only in TypP mode; Load does not hook it.
                _nfcDriver.ChecksumError += new OrdercardDriverNFC2.OrdercardChecksumErrorEvent(_nfcDriver_ChecksumError);
                _nfcDriver.Error += new OrdercardDriverNFC2.ErrorEvent(_nfcDriver_Error);
                _nfcDriver.IsocardRead += new OrdercardDriverNFC2.IsocardReadEvent(_nfcDriver_IsocardRead);
            
                _nfcDriver.OrdercardRead += new OrdercardDriverNFC2.OrdercardReadEvent(_nfcDriver_OrdercardRead);
                _nfcDriver.IsocardRemoved += new OrdercardDriverNFC2.IsocardRemovedEvent(_nfcDriver_IsocardRemoved);
                _nfcDriver.OrdercardRemoved += new OrdercardDriverNFC2.OrdercardRemovedEvent(_nfcDriver_OrdercardRemoved);
            }
            catch (Exception NFCReaderProblem)
            {
                MessageBox.Show("Fehler NFCReader: " + NFCReaderProblem.Message);
            }
        }

        /// <summary>
        /// Removing new delegate instances still detaches the earlier ones, because delegates
        /// compare equal when target and method match.
        /// </summary>
        ~NFCReader()
        {
            if(_nfcDriver != null)
            {
                
                _nfcDriver.Initialized -= new OrdercardDriverNFC2.InitializedEvent(_nfcDriver_Initialized);
                _nfcDriver.ChecksumError -= new OrdercardDriverNFC2.OrdercardChecksumErrorEvent(_nfcDriver_ChecksumError);
                _nfcDriver.Error -= new OrdercardDriverNFC2.ErrorEvent(_nfcDriver_Error);
                _nfcDriver.IsocardRead -= new OrdercardDriverNFC2.IsocardReadEvent(_nfcDriver_IsocardRead);

                _nfcDriver.OrdercardRead -= new OrdercardDriverNFC2.OrdercardReadEvent(_nfcDriver_OrdercardRead);
                _nfcDriver.IsocardRemoved -= new OrdercardDriverNFC2.IsocardRemovedEvent(_nfcDriver_IsocardRemoved);
                _nfcDriver.OrdercardRemoved -= new OrdercardDriverNFC2.OrdercardRemovedEvent(_nfcDriver_OrdercardRemoved);
            }
        }

        #region Wichtige Events bei TypP

        /// <summary>
        /// Removal callbacks are hooked but do nothing; CardRemoved is raised only from
        /// StartReader.
        /// </summary>
        void _nfcDriver_OrdercardRemoved(object sender, EventArgs e)
        {

        }

        void _nfcDriver_IsocardRemoved(object sender, EventArgs e)
        {

        }

        #endregion
       
        public void CloseNFCForm()
        {
            EndThread();
        }

        public void CloseThis()
        {
            EndThread();
        }

        /// <summary>
        /// From a driver thread, Invoke re-runs EndThread on the UI thread, which closes the form
        /// and detaches the handlers.
        /// </summary>
        private void EndThread()
        {
            if (this.InvokeRequired)
                this.Invoke(endDelegate);
            else
                this.Close();

                // This block belongs to neither branch, so after a marshalled call returns it runs
                // a second time on the calling thread.
                if (_nfcDriver != null)
                {

                    _nfcDriver.Initialized -= new OrdercardDriverNFC2.InitializedEvent(_nfcDriver_Initialized);
                    _nfcDriver.ChecksumError -= new OrdercardDriverNFC2.OrdercardChecksumErrorEvent(_nfcDriver_ChecksumError);
                    _nfcDriver.Error -= new OrdercardDriverNFC2.ErrorEvent(_nfcDriver_Error);
                    _nfcDriver.IsocardRead -= new OrdercardDriverNFC2.IsocardReadEvent(_nfcDriver_IsocardRead);

                    _nfcDriver.OrdercardRead -= new OrdercardDriverNFC2.OrdercardReadEvent(_nfcDriver_OrdercardRead);
                    _nfcDriver.IsocardRemoved -= new OrdercardDriverNFC2.IsocardRemovedEvent(_nfcDriver_IsocardRemoved);
                    _nfcDriver.OrdercardRemoved -= new OrdercardDriverNFC2.OrdercardRemovedEvent(_nfcDriver_OrdercardRemoved);
                }
        }

        private void ShowMessage(string message)
        {
            // Invoke blocks the driver's thread until the UI thread has set the label.
            if (this.InvokeRequired)
                this.Invoke(showMessageDelegate, message);
            else
                lblStatus.Text = message;
        }

        private void _nfcDriver_OrdercardRead(object sender, OrdercardReadEventArgs e)
        {
            // In TypP mode both card kinds are reported with IsOrdercard true.
            if (isTypP)
            {
                OnRaiseCustomEventTypP(new CustomEventArgs(e.CardNumber, true));
            }
            else
            {
                OnRaiseCustomEvent(new CustomEventArgs(e.CardNumber  , true));

            }
        }

        private void _nfcDriver_IsocardRead(object sender, OrdercardReadEventArgs e)
        {
            if (isTypP)
            {
                OnRaiseCustomEventTypP(new CustomEventArgs(e.CardNumber, true));
            }
            else
            {
                // In default mode an ISO card is reported with IsOrdercard false, letting
                // subscribers tell it apart from an ordercard.
                OnRaiseCustomEvent(new CustomEventArgs(e.CardNumber   , false));

            }
        }

        /// <summary>
        /// Unlike CloseReader and StartReader, failures here are shown in a message box with their
        /// stack trace rather than ignored.
        /// </summary>
        public void CloseSerialPortNFC()
        {
            try
            {
                _nfcDriver.CloseSerialPort();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Fehler CloseSerial: " + ex.Message + " Stack: " + ex.StackTrace);
            }
        }

        /// <summary>
        /// Any exception from StopReader is discarded, including the NullReferenceException raised
        /// when _nfcDriver is null.
        /// </summary>
        public void CloseReader()
        {
            try
            {
                _nfcDriver.StopReader();
            }
            catch
            {

            }
        }

        // nfc start reader
        public void StartReader()
        {
            try
            {
                // Subscribers first get a "0" card, which parses to 0 and so has status 0; a
                // failure in either step is swallowed, so the caller gets no sign the reader did
                // not start.
                OnRaiseCardRemoved(new CustomEventArgs("0",false));
                _nfcDriver.StartReader();
            }
            catch
            {
                
            }
        }

        protected virtual void OnRaiseCustomEvent(CustomEventArgs e)
        {
            EventHandler<CustomEventArgs> handler = GetCardnumberEvent;

            // Event will be null if there are no subscribers 
            if (handler != null)
            {
                // EndThread runs before the handler, so no further reads reach this form. With no
                // subscriber nothing is closed and the dialog stays open.
                EndThread();
                // Use the () operator to raise the event.
                handler(this, e);
            }
        }

        protected virtual void OnRaiseCustomEventTypP(CustomEventArgs e)
        {
            // Unlike OnRaiseCustomEvent this leaves the form open, so further cards keep arriving.
            EventHandler<CustomEventArgs> handler = GetCardnumberEventTypP;

            // Event will be null if there are no subscribers 
            if (handler != null)
            {
                // Use the () operator to raise the event.
                handler(this, e);
            }
        }

        protected virtual void OnRaiseCardRemoved(CustomEventArgs e)
        {
            
            EventHandler<CustomEventArgs> handler = CardRemoved;
            
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Only records the error; no event is raised and the dialog stays open, so callers read
        /// Retval and Error afterwards.
        /// </summary>
        private void _nfcDriver_Error(object sender, ErrorEventArgs e)
        {
            Retval  = "E";
            Error = e.ErrorMessage;
            
        }

        private void _nfcDriver_ChecksumError(object sender, EventArgs e)
        {
            // Shown on whichever thread the driver raises the event from.
            MessageBox.Show("Checksummen Fehler, nochmals auflegen!");
        }

        /// <summary>
        /// Never hooked; _nfcDriver_CanHandleIso is hooked in Load but also does nothing.
        /// </summary>
        private void _nfcDriver_CanHandleOrdercard(object sender, EventArgs e)
        {
            
        }

        private void _nfcDriver_CanHandleIso(object sender, EventArgs e)
        {

        }

        private void _nfcDriver_Initialized(object sender, EventArgs e)
        {
            // Goes through ShowMessage because the driver may raise Initialized off the UI thread.
            ShowMessage("NFC bereit ....");
        }

        /// <summary>
        /// The form has no control box, so this button is the user's way out; if StopReader throws,
        /// DialogResult is never set and the form stays open.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                _nfcDriver.StopReader();
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (Exception)
            {
            }
            
        }

        private void NFCReader_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void NFCReader_Load(object sender, EventArgs e)
        {
            // Set directly because Load always runs on the UI thread.
            lblStatus.Text = "NFC Karte auflegen";
            
            try
            {
                // TypP mode hooked these in its constructor; hooking them again would call each
                // handler twice per event.
                if (_nfcDriver != null && !isTypP)
                {
                    _nfcDriver.CanHandleIso += new OrdercardDriverNFC2.CanHandleIsoEvent(_nfcDriver_CanHandleIso);
                    _nfcDriver.Error += new OrdercardDriverNFC2.ErrorEvent(_nfcDriver_Error);
                    _nfcDriver.IsocardRead += new OrdercardDriverNFC2.IsocardReadEvent(_nfcDriver_IsocardRead);

                    _nfcDriver.OrdercardRead += new OrdercardDriverNFC2.OrdercardReadEvent(_nfcDriver_OrdercardRead);
                    _nfcDriver.IsocardRemoved += new OrdercardDriverNFC2.IsocardRemovedEvent(_nfcDriver_IsocardRemoved);
                    _nfcDriver.OrdercardRemoved += new OrdercardDriverNFC2.OrdercardRemovedEvent(_nfcDriver_OrdercardRemoved);
                }

            }
            catch (Exception NFCReaderProblem)
            {
                MessageBox.Show("NFCReader_Load_Error: " + NFCReaderProblem.Message);
            }
        }

        /// <summary>
        /// Keeps the raw card number and builds, once in its constructor, two pipe-separated
        /// transfer strings from it.
        /// </summary>
        public class CustomEventArgs : EventArgs
        {

            private string number;
            /// <summary>
            /// Still 0 while the constructor builds the strings, so setting Chipsaldo later does
            /// not change Uebergabe or Uebergabe_numeric.
            /// </summary>
            private int _chipsaldo;
            
            public bool IsOrdercard 
            {
                get
                {
                    return _ordercard;

                }
                set
                {
                    _ordercard = value;
                }
            }

            private bool _ordercard = false ;

            /// <summary>
            /// 1 when lCardNumber is above 0, otherwise 0; written as the first field of both
            /// strings.
            /// </summary>
            private int _status = 0;
            private string _uebergabe = string.Empty;
            private string _uebergabe_numeric = string.Empty;

            /// <summary>
            /// s must not be null, since number.TrimStart is called here. Example: "00A1" gives
            /// lCardNumber 161 and status 1, and Uebergabe becomes "1|A1" padded to 18 characters,
            /// then "|000|000|000|000000000000000161|000000000|999999999|".
            /// </summary>
            public CustomEventArgs(string s  , bool ordercard)
            {
                number = s;
                _ordercard = ordercard;
                if (lCardNumber > 0) _status = 1; else _status = 0;

                _uebergabe = GetUebergabeOrdercardMitBenutzernummerString(number.TrimStart(new char[] { '0' }), lCardNumber);
                _uebergabe_numeric = GetUebergabeOrdercardMitBenutzernummerNum(lCardNumber);
            }

            public string Cardnumber
            {
                get
                {
                    
                    // An all-zero input such as "0000" yields an empty string.
                    return number.TrimStart(new char[] { '0' });
                }
            }

            /// <summary>
            /// Recomputed on each read. Hexadecimal is tried first, so a digits-only value such as
            /// "1234" becomes 0x1234 = 4660, not 1234. The decimal branch is reached only when hex
            /// fails, for example "-5", since HexNumber allows no sign. Input neither parse accepts
            /// gives 0.
            /// </summary>
            public long lCardNumber
            {
                
                get
                {
                    long res = 0;
                    try
                    {
                        if (IsHexString(number))
                        {
                            return Int64.Parse(number, NumberStyles.HexNumber);
                        }
                        else
                        {
                            if (Int64.TryParse(number, out res) == true)
                            {
                                return res;
                            }
                            else
                                return res;
                        }
                    }
                    catch (Exception)
                    {

                        return 0;

                    }
                    

                }
                
            }

            public string Uebergabe_numeric
            {
                get { return _uebergabe_numeric; }
                set { _uebergabe_numeric = value; }
            }

            public string Uebergabe
            {
                get { return _uebergabe; }
            }

            public int Chipsaldo
            {
                get { return _chipsaldo; }
                set { _chipsaldo = value; }
            }

            /// <summary>
            /// Used only as a test; the parsed value is discarded and lCardNumber parses the string
            /// again.
            /// </summary>
            private bool IsHexString(string hexString)
            {
                CultureInfo provider = new CultureInfo("en-US");
                Int64 res = 0;
                return Int64.TryParse(hexString, NumberStyles.HexNumber, provider, out res);
            }

            /// <summary>
            /// Field layout: status, decimal ID padded right to 18, three "000" fields, ID as 18
            /// zero-padded digits, Chipsaldo as 9 digits, the constant 999999999, then a trailing
            /// separator. For ID 161 the second field is "161" followed by 15 spaces.
            /// </summary>
            private string GetUebergabeOrdercardMitBenutzernummerNum(long uniqueID)
            {
                string uniqueIDString = uniqueID.ToString();

                string _1_Ubergabe = String.Empty;
                
                string trennzeichen = "|";
                string rstr = _status.ToString() + trennzeichen + uniqueIDString.PadRight(18) +
                trennzeichen + string.Format("{0:D3}", 0000) +
                trennzeichen+ string.Format("{0:D3}", 0000) +
                trennzeichen + string.Format("{0:D3}", 0000) +
                trennzeichen + string.Format("{0:D18}", uniqueID)+
                trennzeichen + string.Format("{0:D9}", _chipsaldo) +
                trennzeichen + string.Format("{0:D9}", 999999999) +
                trennzeichen + string.Empty;

                return rstr;
            }

            /// <summary>
            /// Same layout as the numeric version, except the second field is the zero-trimmed card
            /// text rather than its decimal value.
            /// </summary>
            private string GetUebergabeOrdercardMitBenutzernummerString(string uniqueID, long luniqueID)
            {
                string uniqueIDString = uniqueID;

                string _1_Ubergabe = String.Empty;

                string trennzeichen = "|";
                string rstr = _status.ToString() + trennzeichen + uniqueIDString.PadRight(18) +
                trennzeichen + string.Format("{0:D3}", 0000) +
                trennzeichen + string.Format("{0:D3}", 0000) +
                trennzeichen + string.Format("{0:D3}", 0000) +
                trennzeichen + string.Format("{0:D18}", luniqueID) +
                trennzeichen + string.Format("{0:D9}", _chipsaldo) +
                trennzeichen + string.Format("{0:D9}", 999999999) +
                trennzeichen + string.Empty;

                return rstr;
            }
        }
    }

    

}
