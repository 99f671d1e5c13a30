/*
 * Reads a key code from a serial port, or from clsVariablen.ColumbusKeyData when
 * clsVariablen.ColumbusKey800 is set, and normalizes it. Line breaks are removed and the text is
 * trimmed, and a reading that contains "0000", or that starts with clsVariablen.IButtonRemoveCode,
 * becomes "0". With clsVariablen.bNoPollingKey set, the result is held back: one call stores it
 * and returns "KE0", and the next call returns the stored code without reading. The two private
 * fields carry that pending code between calls.
 */
using System;
using System.IO.Ports;
using System.Linq;


namespace KassePelrivexBoniersystem.Schloesser
{
    internal class ClsSchlossTmr900 : InterfaceSchloss
    {
        private SerialPort _serialPort;
        string _vglSendCode = string.Empty;
        bool _sendCodeIfNecessary = false;
        public bool ConfigureTmr900 = false;

        public ClsSchlossTmr900(SerialPort port)
        {
            // With ColumbusKey800 set, the port is neither stored nor configured, because incoming
            // data then comes from clsVariablen.ColumbusKeyData.
            if (clsVariablen.ColumbusKey800) return;
            _serialPort = port;
            _serialPort.DtrEnable = false;
            _serialPort.RtsEnable = false;
            // A threshold of 1 raises DataReceived for every single byte that arrives.
            _serialPort.ReceivedBytesThreshold = 1;
            ConfigureTmr900 = false;
        }

        /// <summary>
        /// Lesen des Puffers des seriellen Ports / umbauen der Daten / Trim
        /// Schlüssel "0" nicht gefunden
        /// Endsymbol entfernen
        /// </summary>
        /// <returns></returns>
        public string HandleIncomingData()
        {
            try
            {
                string data;
                string input;
                // This is the second call of the deferred pair: the stored code is handed back
                // once and cleared, and the port is not touched.
                if (_sendCodeIfNecessary)
                {
                    data = _vglSendCode;
                    _sendCodeIfNecessary = false;
                    _vglSendCode = String.Empty;
                    return data;
                }
                else
                {
                    data = clsVariablen.ColumbusKey800 ? clsVariablen.ColumbusKeyData : _serialPort.ReadExisting();
                }

                if (clsVariablen.bNoPollingKey)
                {
                    _sendCodeIfNecessary = true;
                    if (string.IsNullOrEmpty(clsVariablen.IButtonRemoveCode))
                    {
                        // Without a remove code, a "0000" anywhere in the reading counts as the
                        // not-found value "0".
                        if (data.Contains("0000"))
                        {
                            _vglSendCode = "0";
                        }
                        else
                        {
                            // Replacing CR LF with two spaces lets Trim strip them at the ends, so
                            // "1A2B\r\n" becomes "1A2B".
                            input = data.Replace("\r\n", "  ");
                            _vglSendCode = input.Trim();
                        }
                        
                    }
                    else
                    {
                        data = data.Replace("\r\n", "  ");
                        // A reading shorter than the remove code also becomes "0", which keeps the
                        // Substring below within range.
                        if (data.Trim().Length < clsVariablen.IButtonRemoveCode.Length)
                        {
                            _vglSendCode = "0";
                        }
                        else
                        {
                            if (
                                (data.Trim().Substring(0, clsVariablen.IButtonRemoveCode.Length) ==
                                clsVariablen.IButtonRemoveCode))
                            {
                                _vglSendCode = "0";
                            }
                            else
                            {
                                _vglSendCode = data.Trim();
                            }
                        }
                    }
                    // "KE0" is returned while the code waits for the next call.
                    return "KE0";
                }

                if (string.IsNullOrEmpty(clsVariablen.IButtonRemoveCode))
                {
                    if (data.Contains("0000"))
                    {
                        return "0";
                    }

                    input = data.Replace("\r\n", "  ");
                    return input.Trim();
                }
                data = data.Replace("\r\n", "  ");
                if (data.Trim().Length < clsVariablen.IButtonRemoveCode.Length) return "0";

                // With remove code "01", "01FF" gives "0" and "02FF" is returned as "02FF".
                return data.Trim().Substring(0, clsVariablen.IButtonRemoveCode.Length) == clsVariablen.IButtonRemoveCode ? "0" : data.Trim();
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossTMR900"));
                return "Fehler";
            }
        }

        public string HandleOutgoingData()
        {
            try
            {
                // Only the bNoPollingKey branch sets the pending flag, so "SEND" appears only if
                // that setting was switched off while a code was still pending.
                if (!clsVariablen.bNoPollingKey && _sendCodeIfNecessary)
                {
                    return "SEND";
                }
                return string.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossTagKeySteingress"));
                return "Fehler";
            }
        }
    }
}
