/*
 * Drives a serial NFC card reader with newline-terminated ASCII commands and turns its replies
 * into events. The constructor opens the port and sends CMD_OC_ON; the acknowledgement makes
 * ProcessMessage send CMD_ISO_ON, so both card kinds get enabled in turn. _serial_DataReceived
 * assembles lines and ProcessMessage routes them. The two read handlers check a checksum, raise a
 * read event for a new number and restart a 500 ms timer whose expiry counts the card as removed.
 * Errors go through ExceptionHandler, which raises Error or, with no subscriber, writes a log
 * file.
 */
#region Using Directives
using System;
using System.Text;
using System.IO.Ports;
using System.Timers;
using GALVONIA.OrdercardLibrary.EventArguments;
using System.IO;
using System.Globalization;
#endregion

namespace GALVONIA.OrdercardLibrary
{
    public class OrdercardDriverNFC2
    {
        private SerialPort _serial;
        /// <summary>
        /// Milliseconds. It is used both as the serial read/write timeout and as the removal
        /// timeout of both card timers, and every timer reset puts the interval back to this value.
        /// </summary>
        const int _ordercardInterval = 500;

        #region Delegates and Events
        /// <summary>
        /// Events are raised on the thread that detected them: the serial port's data thread for
        /// replies and reads, and a timer thread for removals.
        /// </summary>
        public event InitializedEvent Initialized;
        public delegate void InitializedEvent(object sender, EventArgs e);
        
        public event CanHandleOrdercardEvent CanHandleOrdercard;
        public delegate void CanHandleOrdercardEvent(object sender, EventArgs e);

        public event CanHandleIsoEvent CanHandleIso;
        public delegate void CanHandleIsoEvent(object sender, EventArgs e);
        
        public event OrdercardReadEvent OrdercardRead;
        public delegate void OrdercardReadEvent(object sender, OrdercardReadEventArgs e);

        public event OrdercardRemovedEvent OrdercardRemoved;
        public delegate void OrdercardRemovedEvent(object sender, EventArgs e);

        public event OrdercardChecksumErrorEvent ChecksumError;
        public delegate void OrdercardChecksumErrorEvent(object sender, EventArgs e);

        public event IsocardReadEvent IsocardRead;
        public delegate void IsocardReadEvent(object sender, OrdercardReadEventArgs e);

        public event IsocardRemovedEvent IsocardRemoved;
        public delegate void IsocardRemovedEvent(object sender, EventArgs e);

        public event ErrorEvent Error;
        public delegate void ErrorEvent(object sender, EventArguments.ErrorEventArgs e);

        #endregion

        /// <summary>
        /// remembernumber selects the mode. When true, a card staying on the reader raises its read
        /// event once and a removal event after it leaves. When false, each valid read raises the
        /// event and first closes the port through StopReader. A failure here reaches
        /// ExceptionHandler before anyone can have subscribed to Error, so it only goes to the log
        /// file.
        /// </summary>
        public OrdercardDriverNFC2(string ComPort, bool remembernumber)
        {
            try
            {
                _rememberNumber = remembernumber;

                _serial = new SerialPort(ComPort);
                _serial.BaudRate = 115200;
                _serial.DataBits = 8;
                _serial.Handshake = Handshake.None;
                _serial.Parity = System.IO.Ports.Parity.None;
                _serial.StopBits = StopBits.One;
                _serial.RtsEnable = true;
                _serial.ReadTimeout = _ordercardInterval;
                _serial.WriteTimeout = _ordercardInterval;
                _serial.Encoding = Encoding.ASCII;
                _serial.NewLine = '\n'.ToString();
                // Handlers are attached before Open so they are in place for the first bytes the
                // reader sends.
                _serial.DataReceived += new SerialDataReceivedEventHandler(_serial_DataReceived);
                _serial.ErrorReceived += new SerialErrorReceivedEventHandler(_serial_ErrorReceived);
                
                _serial.Open();
                // DTR is raised after opening, and the input buffer is then cleared, which drops
                // anything received before the enable command goes out.
                _serial.DtrEnable = true;
                _serial.DiscardInBuffer();

                // Both timers start stopped and only a valid read starts them; expiry means no
                // further valid read of that kind arrived within 500 ms.
                _ordercardTimer = new Timer(_ordercardInterval);
                _ordercardTimer.Stop();
                _ordercardTimer.Elapsed += new ElapsedEventHandler(_ordercardTimer_Elapsed);
                _isoTimer = new Timer(_ordercardInterval);
                _isoTimer.Stop();
                _isoTimer.Elapsed += new ElapsedEventHandler(_isoTimer_Elapsed);

                // Only the ordercard command is sent here; ProcessMessage sends CMD_ISO_ON once
                // this one is acknowledged.
                EnableOrdercard();
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }
        #region Overrides

        public void EnableOrdercard()
        {
            // WriteLine appends the port's NewLine, so each command goes out terminated by a
            // single '\n'.
            _serial.WriteLine("CMD_OC_ON");
        }
        public void EnableIsocard()
        {
            _serial.WriteLine("CMD_ISO_ON");
        }

        /// <summary>
        /// Does nothing unless the port is open. Timers are stopped and reset first, then both OFF
        /// commands are written before the buffers are discarded and the port is closed and
        /// disposed.
        /// </summary>
        public void CloseSerialPort()
        {
            if (_serial != null)
            {
                if (_serial.IsOpen)
                {
                    _ordercardTimer.Stop();
                    _isoTimer.Stop();
                    _ordercardTimer.Interval = _ordercardInterval;
                    _isoTimer.Interval = _ordercardInterval;
                    _serial.WriteLine("CMD_OC_OFF");
                    _serial.WriteLine("CMD_ISO_OFF");
                    _serial.DiscardInBuffer();
                    _serial.DiscardOutBuffer();
                    _serial.Close();
                    _serial.Dispose();
                }
            }
        }

        /// <summary>
        /// Reopens the port if StopReader closed it, resets both timers and re-sends both ON
        /// commands; their acknowledgements come back through _serial_DataReceived as usual.
        /// Exceptions here are swallowed without reaching Error or the log.
        /// </summary>
        public void StartReader()
        {
            try
            {
                if (!_serial.IsOpen)
                {
                    _serial.Open();
                    _serial.DtrEnable = true;
                }

                _ordercardTimer.Stop();
                _ordercardTimer.Interval = _ordercardInterval;

                _isoTimer.Stop();
                _isoTimer.Interval = _ordercardInterval;

                _serial.WriteLine("CMD_OC_ON");
                _serial.WriteLine("CMD_ISO_ON");
            }
            catch (Exception)
            {


            }
        }

        /// <summary>
        /// In non-remember mode this runs after each read, so the reader stays off until
        /// StartReader is called. The OFF commands are written before Close because writing to a
        /// closed port throws. Any exception is swallowed silently.
        /// </summary>
        public void StopReader()
        {
            try
            {
                _serial.WriteLine("CMD_OC_OFF");
                _serial.WriteLine("CMD_ISO_OFF");

                if (_serial.IsOpen)
                    _serial.Close();

                _ordercardTimer.Stop();
                _isoTimer.Stop();
                _ordercardTimer.Interval = _ordercardInterval;
                _isoTimer.Interval = _ordercardInterval;
            }
            catch (Exception)
            {


            }
        }

        public void Dispose()
        {
            // OFF commands are sent only while the port is open; Close and Dispose run either way.
            if (_serial.IsOpen)
            {
                _serial.WriteLine("CMD_OC_OFF");
                _serial.WriteLine("CMD_ISO_OFF");
            }
            _serial.Close();
            _serial.Dispose();
        }

        /// <summary>
        /// Appends to c:\log\galvonianfc.log when that folder exists; otherwise it writes to
        /// galvonianfc.log in the working directory. Text is written with code page 1252.
        /// </summary>
        private void WriteLogFile(string message)
        {
            string dataDir = "c:\\log";
            if (Directory.Exists(dataDir))
                dataDir = "c:\\log\\ordermannfc.log";
            else
                dataDir = "galvonianfc.log";

            // The file is opened in append mode, so it is created on first use and later messages
            // add to it; the using block closes it after each message.
            using (StreamWriter sw = new StreamWriter(dataDir, true, Encoding.GetEncoding(1252)))
            {
                // Timestamps use the current culture's short date and short time formats.
                sw.WriteLine(DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + ": " + message);
                sw.Close();
            }
        }

        #endregion

        #region Serial Port Event Handlers

        /// <summary>
        /// Runs on the port's event thread each time bytes arrive. ReadExisting returns whatever is
        /// buffered, which can be part of a line, one line or several lines, and _receiveBuffer
        /// carries an unfinished line from one call to the next.
        /// </summary>
        private void _serial_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            try
            {
                string data = _serial.ReadExisting();

                // A chunk of more than 10 characters is split on '\n' directly, after any earlier
                // partial line in _receiveBuffer is put in front of it. An unfinished tail is kept.
                if (data.Length > 10)
                {
                    // Example: with _receiveBuffer "EVT_O" and data
                    // "C_READ_0102_30\nACK_CMD_ISO_ON\nEV", the split yields the full read line,
                    // the ack line and "EV", and "EV" becomes the new buffer.
                    string[] split = (_receiveBuffer + data).Split('\n');
                    // The last element is the text after the final '\n'. It is empty when the
                    // chunk ended with a newline and otherwise an unfinished line, so it is set
                    // aside and blanked out for the loop.
                    string tail = split[split.Length - 1];
                    split[split.Length - 1] = string.Empty;
                    string ordercard = string.Empty;

                    foreach (string s in split)
                    {
                        if(!string.IsNullOrEmpty(s))
                        {
                            if (s.Contains("EVT_OC_READ") || s.Contains("EVT_ISO_READ"))
                            {
                                //Only check the last card read so we don't get timeouts as it will try to process multiple cards at once.
                                ordercard = s;
                            }
                            else
                            {
                                // Non-read lines are handled in arrival order; read lines are held
                                // back, and only the last one is processed after the loop.
                                ProcessMessage(s);
                                _receiveBuffer = "";
                            }
                        }
                    }

                    // This replaces whatever the loop left in the buffer, so the partial line
                    // survives until the next call.
                    _receiveBuffer = tail;

                    if (!string.IsNullOrEmpty(ordercard))
                    {
                        ProcessMessage(ordercard);
                    }
                }
                else
                {
                    // Short chunks are handled byte by byte: '\n' (0x0A) completes the buffered
                    // line, '\r' (0x0D) is dropped and any other byte is appended. A '\n' with an
                    // empty buffer passes an empty string, which ProcessMessage matches to no
                    // branch.
                    byte[] ba = Encoding.ASCII.GetBytes(data);
                    foreach (byte b in ba)
                    {
                        if (b == 0x0A)
                        {
                            ProcessMessage(_receiveBuffer);
                            _receiveBuffer = "";
                        }
                        else if (b == 0x0D)
                        {
                            continue;
                        }
                        else
                            _receiveBuffer += Encoding.ASCII.GetString(new byte[] { b });
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }

        /// <summary>
        /// Expects EVT_OC_READ_, the number, '_' and the checksum; splitting on '_' puts the number
        /// at index 3 and the checksum at index 4. A message with fewer parts throws
        /// IndexOutOfRangeException, which ExceptionHandler reports.
        /// </summary>
        private void ProcessOrdercardRead(string message)
        {
            try
            {
                string[] messageParts = message.Split('_');

                if (!CheckChecksum(messageParts[3], messageParts[4]))
                {
                    if (ChecksumError != null)
                        ChecksumError.Invoke(this, new EventArgs());
                }
                else
                {
                    // Every valid read restarts the removal timer, so the timer does not expire
                    // while the same card keeps being reported.
                    _ordercardTimer.Stop();
                    _ordercardTimer.Interval = _ordercardInterval;
                    _currentOrdercardNumber = messageParts[3];
                    _ordercardTimer.Start();

                    // _previousOrdercard is set only in remember mode and is cleared on timer
                    // expiry. In the other mode it stays null, so every valid read qualifies.
                    if (_currentOrdercardNumber != _previousOrdercard)
                    {
                        if (OrdercardRead != null)
                        {
                            // StopReader closes the port before subscribers run, so only one read
                            // is delivered until StartReader is called. The reader is stopped only
                            // when a handler is attached.
                            if (!_rememberNumber)
                                StopReader();

                            OrdercardReadEventArgs oc = new OrdercardReadEventArgs(_currentOrdercardNumber);
                            OrdercardRead.Invoke(this, oc);
                        }
                    }

                    if (_rememberNumber)
                        _previousOrdercard = _currentOrdercardNumber;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }

        /// <summary>
        /// Turns a hex string into bytes, two digits per byte, and left-pads an odd length with
        /// '0': "ABC" becomes "0ABC" and then {0x0A, 0xBC}. Null or empty input returns null, and a
        /// non-hex digit makes Convert.ToByte throw FormatException.
        /// </summary>
        private byte[] ParseByteString(string data)
        {
            byte[] bytearray = null;
            int arraylength = 0;

            if (data != null && data.Length > 0)
            {
                if (data.Length % 2 != 0)
                    data = "0" + data;

                arraylength = data.Length / 2;
                bytearray = new byte[arraylength];

                string bytestring;

                for (int i = 0; i < arraylength; i++)
                {
                    bytestring = data.Substring(i * 2, 2);
                    bytearray[i] = Convert.ToByte(bytestring, 16);
                }
            }
            return bytearray;
        }


        /// <summary>
        /// Formats the bytes field, which ProcessIsoCardRead fills, as uppercase hex in reverse
        /// byte order. With exactly 8 bytes, byte 0 is left out, which gives 14 digits. Otherwise
        /// all bytes are reversed and the text is right-padded with '0' to at least 14 characters:
        /// {0x04, 0xA1, 0xB2, 0xC3} gives "C3B2A104" and then "C3B2A104000000".
        /// </summary>
        public String ToStringNFC()
        {
            StringBuilder sb = new StringBuilder();
            if (bytes.Length == 8)
            {
                if (bytes != null && bytes.Length > 0)
                {
                    for (int i = bytes.Length - 1; i >= 1; i--)
                    {
                        sb.Append(bytes[i].ToString("X2"));
                    }
                }
            }
            else
            {
                if (bytes != null && bytes.Length > 0)
                {
                    for (int i = bytes.Length - 1; i >= 0; i--)
                    {
                        sb.Append(bytes[i].ToString("X2"));
                    }

                    string id = sb.ToString().PadRight(14, '0');

                    sb = new StringBuilder();
                    sb.Append(id);

                }

            }
            return sb.ToString();

        }

        /// <summary>
        /// Same flow as ProcessOrdercardRead, except that the number is reformatted first. The raw
        /// hex digits pass through ParseByteString into bytes and then through ToStringNFC, and
        /// that text is what gets compared, remembered and reported.
        /// </summary>
        private void ProcessIsoCardRead(string message)
        {
            try
            {
                string[] messageParts = message.Split('_');

                // The checksum is verified on the raw hex digits from the message, before any
                // reformatting.
                if (!CheckChecksum(messageParts[3], messageParts[4]))
                {
                    if (ChecksumError != null)
                        ChecksumError.Invoke(this, new System.EventArgs());
                }
                else
                {
                    _isoTimer.Stop();
                    _isoTimer.Interval = _ordercardInterval;
                    _currentIsocardNumber = messageParts[3];
                    bytes = ParseByteString(_currentIsocardNumber);
                    _currentIsocardNumber = ToStringNFC();
                    _isoTimer.Start();

                    if (_currentIsocardNumber != _previousISO)
                    {
                        if (IsocardRead != null)
                        {
                            if (!_rememberNumber)
                                StopReader();

                            OrdercardReadEventArgs isocardevent = new OrdercardReadEventArgs(_currentIsocardNumber);
                            IsocardRead.Invoke(this, isocardevent);
                        }
                    }

                    if (_rememberNumber)
                        _previousISO = _currentIsocardNumber;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }

        /// <summary>
        /// Holds the last parsed isocard number; ProcessIsoCardRead writes it and ToStringNFC reads
        /// it.
        /// </summary>
        private byte[] bytes;

        /// <summary>
        /// Checks the checksum.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="checksum">The checksum.</param>
        /// <returns></returns>
        private bool CheckChecksum(string message, string checksum)
        {
            try
            {
                // Adds the message's hex digit pairs as bytes, keeps the low byte, formats it as
                // two uppercase hex digits and swaps them. Example: "0102" sums to 3, which gives
                // "03" and then "30". That text must equal checksum exactly, so the comparison is
                // case-sensitive.
                long result = 0;

                // With an odd-length message the last Substring throws. The catch reports it and
                // the method returns false, so the caller also raises ChecksumError.
                for (int i = 0; i < message.Length; i += 2)
                {
                    string substr = message.Substring(i, 2);
                    byte b = byte.Parse(substr, NumberStyles.HexNumber);
                    result = result + b;
                }

                byte a = (byte)(result % 0X100);
                string c = String.Format("{0:X2}", (a));
                c = c.Substring(1, 1) + c.Substring(0, 1);
                if (c.Equals(checksum))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
            return false;
        }
        #endregion

        #region Message Handlers

        private void ProcessMessage(string message)
        {
            try
            {
                // Acknowledgements must match the whole line, while read events are matched by
                // prefix. Anything else, including an empty line, is ignored.
                if (message == "ACK_CMD_OC_ON")
                {
                    // Initialized is raised on each ON acknowledgement, so it can fire twice
                    // during start-up.
                    if (Initialized != null)
                        Initialized.Invoke(this, new EventArgs());
                    _supportsOrdercard = true;
                    // Chains the enabling: CMD_ISO_ON is sent after the ordercard acknowledgement
                    // only while _supportsIso is still false, so a later StartReader does not
                    // cause a duplicate.
                    if (!_supportsIso)
                        EnableIsocard();
                    if (CanHandleOrdercard != null)
                    {
                        CanHandleOrdercard.Invoke(this, new EventArgs());
                    }
                }
                else if (message == "NAK_CMD_OC_ON")
                {
                    // A NAK only records the lack of support; no event is raised.
                    _supportsOrdercard = false;
                }
                else if (message == "ACK_CMD_ISO_ON")
                {
                    if (Initialized != null)
                        Initialized.Invoke(this, new EventArgs());
                    _supportsIso = true;
                    if (CanHandleIso != null)
                        CanHandleIso.Invoke(this, new EventArgs());
                }
                else if (message == "NAK_CMD_ISO_ON")
                {
                    _supportsIso = false;
                }
                else if (message.StartsWith("EVT_OC_READ_"))
                {
                    ProcessOrdercardRead(message);
                }
                else if (message.StartsWith("EVT_ISO_READ_"))
                {
                    ProcessIsoCardRead(message);
                }
                else
                {
                    //Invalid message
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }
        #endregion

        #region Timeout Event Handlers

        private void _ordercardTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                // Stopped here because System.Timers.Timer repeats by default; the next valid read
                // restarts it.
                _ordercardTimer.Stop();
                System.EventArgs a = new System.EventArgs();
                _ordercardTimer.Interval = _ordercardInterval;
                _currentOrdercardNumber = null;

                // OrdercardRemoved fires only in remember mode and only if a card had been
                // reported. Clearing the remembered number lets the next read of the same card
                // raise OrdercardRead again.
                if (_rememberNumber)
                {
                    if (OrdercardRemoved != null && _previousOrdercard != null)
                        OrdercardRemoved.Invoke(this, a);

                    _previousOrdercard = null;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }

        private void _isoTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                // Mirrors the ordercard timeout for isocards, using _previousISO and
                // IsocardRemoved.
                _isoTimer.Stop();
                System.EventArgs a = new System.EventArgs();
                _isoTimer.Interval = _ordercardInterval;
                _currentIsocardNumber = null;

                if (_rememberNumber)
                {
                    if (IsocardRemoved != null && _previousISO != null)
                    {
                        IsocardRemoved.Invoke(this, a);
                    }

                    _previousISO = null;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler(ex);
            }
        }
        #endregion

        #region Exception Handlers
        private void _serial_ErrorReceived(object sender, SerialErrorReceivedEventArgs e)
        {
            // Serial line errors are reported as a generic exception with a fixed message, through
            // the same path as other failures.
            Exception ex = new Exception("Serial error received.");
            ExceptionHandler(ex);
        }

        private void ExceptionHandler(Exception ex)
        {
            // With an Error subscriber, the exception is handed over and nothing is logged;
            // without one, only its message goes to the log file.
            EventArguments.ErrorEventArgs eea = new EventArguments.ErrorEventArgs(ex, ex.Message);

            if (Error != null)
                Error.Invoke(this, eea);

            else
            {
                WriteLogFile(ex.Message);
            }
        }

        #endregion

        #region Variables

        /// <summary>
        /// Holds the unfinished line between DataReceived calls and is emptied whenever a line is
        /// completed.
        /// </summary>
        private string _receiveBuffer = "";
        /// <summary>
        /// Set on each valid read and reset to null when the matching timer expires.
        /// </summary>
        private string _currentOrdercardNumber = null;
        private string _currentIsocardNumber = null;

        private Timer _ordercardTimer = null;
        private Timer _isoTimer = null;

        /// <summary>
        /// The last reported number per card kind. It is set only in remember mode, cleared when
        /// that kind's timer expires and compared against to suppress repeat read events.
        /// </summary>
        private string _previousOrdercard = null;
        private string _previousISO = null;

        /// <summary>
        /// Set by ACK and NAK replies; _supportsIso also decides whether an ordercard
        /// acknowledgement sends CMD_ISO_ON.
        /// </summary>
        private bool _supportsOrdercard = false;
        private bool _supportsIso = false;

        private bool _rememberNumber = false;
        #endregion
    }
}
