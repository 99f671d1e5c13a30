/*
 * Reads a lock reply from a serial port, finds the first "W" and turns the three characters after
 * it into a number with at least two digits. Data with no "W", or with fewer than three characters
 * after it, is discarded and answered with "KE0". A reading of "000" yields "0". Outgoing handling
 * sends nothing and reports no error.
 */
using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem.Schloesser
{
    /// <summary>
    /// Schließanlage Austromat
    /// </summary>
    internal class ClsSchlossAustromat : InterfaceSchloss
    {
        private SerialPort _serialPort;

        public ClsSchlossAustromat(SerialPort port)
        {
            _serialPort = port;
            // neues Datenformat hinten 4 stellig
            _serialPort.ReceivedBytesThreshold = 4;
        }

        /// <summary>
        /// Den Puffer des seriellen Ports lesen => ab dem "W" müssen 4 Zeichen vorhanden sein.
        /// Die 3 Ziffern nach dem "W" werden als Zahl mindestens zweistellig zurückgegeben.
        /// </summary>
        /// <returns>Umgebaute Eingabedaten des seriellen Ports.</returns>
        public string HandleIncomingData()
        {
            string returnData = string.Empty;
            string returnDataOK = string.Empty;
            int bufferCount = _serialPort.BytesToRead;
            // ReadExisting takes everything buffered in one go, so a reply that arrives in pieces
            // is judged only on the part received so far.
            string serialPortBuffer = _serialPort.ReadExisting();
            string newSerialbuffer = string.Empty;

            try
            {
                // prüfen ob W ist im Buffer und obs dran hängt

                if (serialPortBuffer.Contains("W"))
                {
                    if (serialPortBuffer.Length < 4)
                    {
                        _serialPort.DiscardInBuffer();
                        return "KE0";
                    }
                    // Cutting at the first "W" drops leading noise, so "x9W012" becomes "W012".
                    newSerialbuffer = serialPortBuffer.Substring(serialPortBuffer.IndexOf("W", StringComparison.Ordinal));
                    if (!(newSerialbuffer.StartsWith("W") && newSerialbuffer.Length >= 4))
                    {
                        _serialPort.DiscardInBuffer();
                        return "KE0";
                    }

                  }
                else
                {
                    _serialPort.DiscardInBuffer();
                    return "KE0";
                }
                string word = newSerialbuffer;
                if (word.Substring(0, 1) == "W")
                {
                    // Only the three characters after the W are used, and anything beyond them is
                    // ignored.
                    returnData = word.Substring(1, 3);
                }
                else _serialPort.DiscardInBuffer();
                
                // An all-zero code is answered with "0" before parsing, so it never reaches the
                // two-digit formatting.
                if (string.IsNullOrEmpty(returnData) || returnData == "000") return "0";

                int iReturnData;

                // A non-numeric code such as "W1A2" falls back to 0 and so yields "00", unlike
                // "000", which has already returned "0".
                if (!Int32.TryParse(returnData, out iReturnData))
                {
                    iReturnData=0;
                }
                // D2 pads to at least two digits, so "007" gives "07" and "123" stays "123".
                return String.Format("{0:D2}", iReturnData);            }
            catch (Exception ex)
            {
                // Exceptions are logged and reported to the caller as the string "Fehler" instead
                // of being thrown.
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossAustromat"));
                return "Fehler";
            }
        }

        /// <returns>Fehlercode als String</returns>
        public string HandleOutgoingData()
        {
            try
            {
                // No request is written for this lock, and the empty string means there is no
                // error code.
                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossWmfneu"));
                return "Fehler";
            }
        }
    }
}
