/*
 * Reads a framed reply from a serial port. When at least five bytes are waiting, all of them are
 * read and logged as text, the first STX byte is found, and the four bytes after it must end with
 * EOT. The three bytes in between, decoded with code page 1252, are returned, with "000" logged
 * and returned as "0". Anything else yields "KE0" after the input buffer is discarded. Reads and
 * writes time out after one second, and outgoing handling only empties both buffers.
 */
using System;
using System.IO.Ports;
using System.Text;

namespace KassePelrivexBoniersystem.Schloesser
{
    /// <summary>
    /// neue Schließanlage WMF
    /// </summary>
    internal class ClsSchlossWmFneu2 : InterfaceSchloss
    {
        private const byte Stx = 0x02; // definiertes Anfangszeichen
        private const byte Eot = 0x04; // definiertes Endzeichen
        private SerialPort serialPort;

        public ClsSchlossWmFneu2(SerialPort port)
        {
            serialPort = port;
            serialPort.ReceivedBytesThreshold = 1;
            // A blocked Read or Write throws TimeoutException after one second instead of waiting
            // indefinitely.
            serialPort.ReadTimeout = 1000;
            serialPort.WriteTimeout=1000;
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
            var serialPortResponse = new byte[serialPort.BytesToRead];
            // Read is outside the try block, so a timeout or port exception here reaches the
            // caller instead of being logged.
            serialPort.Read(serialPortResponse, 0, serialPortResponse.Length);
            var fehlerCode = new byte[4];
            // The raw bytes, including STX and EOT, are decoded as code page 1252 for the log, and
            // this line is also outside the try block.
            WriteLog.WriteLogFileOM("gelesene Bytes vom WMfneu: " + Encoding.GetEncoding(1252).GetString(serialPortResponse));

            try
            {
                if (serialPortResponse.GetLength(0) >= 5)
                {
                    int i = 0;
                    foreach (byte a in serialPortResponse)
                    {
                        // Only the first STX opens the frame, and a later 0x02 is collected as
                        // data. Leading bytes are skipped, so 0x41 0x02 'A' 'B' 'C' 0x04 gives
                        // "ABC".
                        if (a == Stx && !stxGefunden)
                        {
                            stxGefunden = true;
                        }
                        else
                        {
                            if (stxGefunden)
                            {
                                // At most four bytes after STX are kept, and any surplus is
                                // ignored.
                                if (i < 4)
                                {
                                    fehlerCode[i] = a;
                                    i++;
                                }
                            }
                        }
                    }
                    // Without an STX, or with fewer than four bytes after it, fehlerCode[3] stays
                    // zero and the frame is rejected.
                    if (fehlerCode[3] == Eot)
                    {
                        var bytetoHold = new byte[3];
                        for (int a = 0; a < 3; a++)
                        {
                            bytetoHold[a] = fehlerCode[a];
                        }
                        // Code page 1252 turns each of the three bytes into exactly one character.
                        string returnString = Encoding.GetEncoding(1252).GetString(bytetoHold);
                        if (returnString == "000")
                        {
                            WriteLog.WriteLogFileOM("WMfneu: *NULL* ");
                            serialPort.DiscardInBuffer();
                            return "0";
                        }
                        else
                        {
                            serialPort.DiscardInBuffer();
                            return returnString;
                        }
                    }
                    // A frame without EOT in the fourth position is discarded, so the next frame
                    // must arrive complete.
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
                // Both buffers are emptied and nothing is sent to the lock.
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
