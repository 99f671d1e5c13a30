/*
 * Polls a lock by clearing both port buffers and sending the single character "a". Incoming data
 * is not evaluated here and always yields an empty string.
 */
using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem.Schloesser
{
    /// <summary>
    /// alte Schließanlage WMF
    /// </summary>
    internal class ClsSchlossWmfalt : InterfaceSchloss
    {
        private readonly SerialPort _serialPort;
        public ClsSchlossWmfalt(SerialPort port)
        {
            _serialPort = port;
        }

        public string HandleIncomingData()
        {
            return String.Empty;
        }
        /// <summary>
        /// Der Puffer wird gelöscht und der "abfragekürzel" wird verschickt.
        /// </summary>
        /// <returns>Fehlercode als String</returns>
        public string HandleOutgoingData()
        {
            try
            {
                // Buffers are cleared only on an open port. The Write below still runs, and on a
                // closed port SerialPort throws InvalidOperationException, which is logged and
                // returned as "Fehler".
                if (_serialPort.IsOpen)
                {
                    _serialPort.DiscardInBuffer();
                    _serialPort.DiscardOutBuffer();
                }
                _serialPort.Write("a");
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
