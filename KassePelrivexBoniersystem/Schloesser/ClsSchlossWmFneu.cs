/*
 * Reads a framed reply from a serial port. Once at least five bytes are waiting, all of them are
 * read, the first STX byte is located, and the four bytes after it must end in EOT. The three
 * bytes in between are decoded with code page 1252 and returned, with "000" mapped to "0". A frame
 * that does not fit yields "KE0". Apart from the exception path, every read ends by discarding the
 * input buffer, so leftover bytes never carry into the next call. Outgoing handling only clears
 * both buffers.
 */
using System;
using System.IO.Ports;
using System.Text;

namespace KassePelrivexBoniersystem.Schloesser
{
    /// <summary>
    /// neue Schließanlage WMF
    /// </summary>
    internal class ClsSchlossWmFneu : InterfaceSchloss
    {
        private const byte Stx = 0x02; // definiertes Anfangszeichen
        private const byte Eot = 0x04; // definiertes Endzeichen
        private SerialPort serialPort;

        public ClsSchlossWmFneu(SerialPort port)
        {
            serialPort = port;
            // A threshold of 1 raises DataReceived on every byte, which is why HandleIncomingData
            // waits for five bytes itself.
            serialPort.ReceivedBytesThreshold = 1;
        }

        /// <summary>
        /// Den Puffer des seriellen Ports lesen => nach dem STX werden 3 Zeichen und das EOT erwartet.
        /// Die 3 Zeichen werden zurückgegeben, "000" als "0".
        /// </summary>
        /// <returns>Umgebaute Eingabedaten des seriellen Ports.</returns>
        public string HandleIncomingData()
        {
            string serialPortBuffer = string.Empty;
            string returnData = string.Empty;
            bool stxGefunden = false;
            int bufferCount = serialPort.BytesToRead;

            // Daten sind noch nicht vollständig vorhanden, deshalb definiertes Endzeichen abwarten
            if (bufferCount < 5) return "KE0";
            // The array is sized from BytesToRead again, which may have grown since the check
            // above.
            var serialPortResponse = new byte[serialPort.BytesToRead];
            // Read sits outside the try block, so an exception from it reaches the caller instead
            // of being logged.
            serialPort.Read(serialPortResponse, 0, serialPortResponse.Length);
            var fehlerCode = new byte[4];

            try
            {
                if (serialPortResponse.GetLength(0) >= 5)
                {
                    int i = 0;
                    foreach (byte a in serialPortResponse)
                    {
                        // Only the first STX opens the frame, and a later 0x02 byte is stored as
                        // data. Bytes before it are skipped, so 0x41 0x02 '1' '2' '3' 0x04 gives
                        // "123".
                        if (a == Stx && !stxGefunden)
                        {
                            stxGefunden = true;
                        }
                        else
                        {
                            if (stxGefunden)
                            {
                                // At most four bytes after STX are kept, and the rest is dropped.
                                if (i < 4)
                                {
                                    fehlerCode[i] = a;
                                    i++;
                                }
                            }
                        }
                    }
                    // If no STX came, or fewer than four bytes followed it, fehlerCode[3] keeps
                    // its zero default and the frame is rejected.
                    if (fehlerCode[3] == Eot)
                    {
                        var bytetoHold = new byte[3];
                        for (int a = 0; a < 3; a++)
                        {
                            bytetoHold[a] = fehlerCode[a];
                        }
                        // Code page 1252 maps each byte to one character, so three bytes give a
                        // three-character string.
                        string returnString = Encoding.GetEncoding(1252).GetString(bytetoHold);
                        if (returnString == "000")
                        {
                            serialPort.DiscardInBuffer();
                            return "0";
                        }
                        else
                        {
                            serialPort.DiscardInBuffer();
                            return returnString;
                        }
                    }
                    serialPort.DiscardInBuffer();
                    return "KE0";
                }
                serialPort.DiscardInBuffer();
                return "KE0";
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossWMFneu"));
                return "Fehler";
            }
        }

        /// <summary>
        /// Der Puffer wird gelöscht.
        /// </summary>
        /// <returns>Fehlercode als String</returns>
        public string HandleOutgoingData()
        {
            try
            {
                // Both buffers are emptied and nothing is written to the lock.
                serialPort.DiscardInBuffer();
                serialPort.DiscardOutBuffer();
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
