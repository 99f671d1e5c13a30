using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem.Schloesser
{
    /// <summary>
    /// Tag key lock: it is polled with "I\r\n" and answers with "g", two code characters and CR LF.
    /// </summary>
    internal class ClsSchlossTagKey : InterfaceSchloss
    {
        private SerialPort _serialPort;
        public ClsSchlossTagKey(SerialPort port)
        {
            _serialPort = port;
            // neue Initialisierung, der Port soll immer geöffnet sein, rts und DTR auf true
            // sonst zu langsam beim isOpen() und anschließendes Schließen des Ports ca.70ms
            _serialPort.DtrEnable = true;
            _serialPort.RtsEnable = true ;
            // The event waits for 5 bytes, the length of one full answer.
            _serialPort.ReceivedBytesThreshold = 5;
        }
        /// <summary>
        /// Den Puffer des seriellen Ports lesen => es müssen 5 Zeichen gelesen werden
        /// "g", danach 2 Zeichen Schlüssel-Code, danach ein <CR><LF>
        /// Die beiden Zeichen des Schlüssel-Codes werden zurückgegeben.
        /// </summary>
        /// <returns>Umgebaute Eingabedaten des seriellen Ports.</returns>
        public string HandleIncomingData()
        {
            string serialPortBuffer = String.Empty;
            string returnData = String.Empty;
            int bufferCount = _serialPort.BytesToRead;
            string readAllInBuffer = _serialPort.ReadExisting();

            // "gFF" is the lock's error answer, which is treated as no key present.
            if (readAllInBuffer == "gFF\r\n") // hat er einen Fehler gemeldet?
            {
                if (_serialPort.IsOpen)
                _serialPort.DiscardInBuffer();
                return "0"; // dann ist der Schlüssel nicht da
            }
            // Only an exact 5-character read is parsed; longer reads with several answers fall
            // through to "KE0".
            if (readAllInBuffer.Length == 5)
            {
                try
                {
                    if (readAllInBuffer.Substring(0, 1) == "g" && readAllInBuffer.Substring(3, 2) == "\r\n")
                    {
                        returnData = readAllInBuffer.Substring(1, 2);
                    }
                    else
                    {
                        if (_serialPort.IsOpen) _serialPort.DiscardInBuffer();
                    }
                    // A wrongly framed 5-character read returns an empty string, not "KE0".
                    return returnData;
                }
                catch (Exception ex)
                {
                    WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossTagKeySteingress"));
                    return "Fehler";
                }
            }
            // A single character means the answer is still arriving, signalled as "KE".
            if (readAllInBuffer.Length == 1)
            {
                return "KE";
            }
            if (_serialPort.IsOpen) _serialPort.DiscardInBuffer();
            return "KE0";;
        }

        public string HandleOutgoingData()
        {
            try
            {
                // Old input is cleared before the poll so that the next read holds only the new
                // answer.
                _serialPort.DiscardInBuffer();
                _serialPort.DiscardOutBuffer();
                const string tagKey = "I\r\n";
                _serialPort.Write(tagKey);
                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossTagKeySteingress"));
                return "Fehler";
            }
        }

    }
}
