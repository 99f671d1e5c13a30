/*
 * Reads chip reader frames from a serial port and raises KabaEvent with the remaining balance in
 * cents, or KabaErrorEvent with a message when opening fails or a frame cannot be read. The
 * constructor creates the port and hooks DataReceived; OpenPort must be called before any data
 * arrives, and ClosePort releases the port. _isErrorOccured records the outcome of the last open
 * attempt or frame and is cleared on open and on close.
 */
using System;
using System.IO.Ports;
using System.Text;
using LogException;

namespace KassePelrivexBoniersystem.Classes
{
    public class KabaBenzingEventArgs : EventArgs
    {
        public readonly string Retval;
        public KabaBenzingEventArgs(string val)
        {
            Retval = val;
        }
    }

    public class clsKabaBenzing
    {
        public event KabaBenzingEventHandler KabaEvent;
        public event KabaBenzingEventHandler KabaErrorEvent;
        private SerialPort _kabaport = null;
        private string tischnummer = "0000000000000000";
        public bool _isErrorOccured = false;


        public clsKabaBenzing(string com, int baud)
        {
            try
            {
                string s = "COM";
                // Accepts either a full port name such as 'COM3' or only the number '3'.
                if (!com.Contains("COM")) s += com; else s = com;
                _kabaport = new SerialPort(s, baud);
                _kabaport.DataReceived += _kabaport_DataReceived;
            }
            catch (Exception ex)
            {
                // If construction fails, _kabaport stays null and OpenPort and ClosePort then do
                // nothing.
                clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
                _isErrorOccured = true;
            }
        }

        public void OpenPort()
        {
            try
            {
                _isErrorOccured = false;
                if (_kabaport != null)
                {
                    if (!_kabaport.IsOpen) _kabaport.Open();
                }
            }
            catch(Exception ex)
            {
                clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
                KabaBenzingEventArgs e = new KabaBenzingEventArgs("Fehler beim Chipleser! Anschluss nicht korrekt!");
                OnKabaBenzingErrorEvent(e);
            }
        }

        public void ClosePort()
        {
            try
            {
                if (_kabaport != null)
                {
                    if (_kabaport.IsOpen) _kabaport.Close();
                }              
            }
            catch (Exception ex)
            {
                clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
            }
            _isErrorOccured = false;
        }

        private void OnKabaBenzingEvent(KabaBenzingEventArgs e)
        {
            if (KabaEvent != null) KabaEvent(this, e);
        }

        private void OnKabaBenzingErrorEvent(KabaBenzingEventArgs e)
        {
            if (KabaErrorEvent != null) KabaErrorEvent(this, e);
        }


        private int GetChecksum(byte[] buffer)
        {
            int checksum = 0;
            for (int i = 0; i < buffer.Length; i++)
            {
                // The hash code of a byte is its own value, so this XORs all bytes, e.g. 0x31 ^
                // 0x32 = 0x03.
                checksum ^= buffer[i].GetHashCode();
            }
            return checksum;
        }




        private void _kabaport_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            try
            {
                // Returns until at least 22 bytes are buffered; a partial frame stays in the
                // buffer and is read with the data of a later event.
                if (_kabaport.BytesToRead < 22)
                {
                    return;
                }
                byte[] input = new byte[_kabaport.BytesToRead];
                _kabaport.Read(input, 0, input.Length);
                byte[] checkdata = new byte[20];
                int z = 0;
                // Bytes 1 to 20 are the checksummed payload; byte 0 is left out and byte 21
                // carries the checksum.
                for (int t = 1; t < 21; t++)
                {
                    checkdata[z] = input[t];
                    z++;
                }
                // A checksum mismatch raises no event and only sets _isErrorOccured.
                if (input[21] == GetChecksum(checkdata))
                {
                    _isErrorOccured = false;
                    string retstring = Encoding.ASCII.GetString(input);
                    // Characters 15 to 19 are parsed as a decimal in the current culture,
                    // multiplied by 100, truncated to whole cents and padded to 16 digits, e.g. a
                    // parsed 12.5 becomes 1250 and '0000000000001250'.
                    string rest = retstring.Substring(15, 5);
                    long restcent = (long)((decimal.Parse(rest)) * 100);
                    KabaBenzingEventArgs args = new KabaBenzingEventArgs(string.Format("{0:D16}", restcent));

                    OnKabaBenzingEvent(args);
                }
                else _isErrorOccured = true;
            }
            catch (Exception ex)
            {
                // Parse failures, frames shorter than expected and port errors all end here and
                // are reported as a transmission error.
                clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
                KabaBenzingEventArgs args = new KabaBenzingEventArgs("Chipleser Übertragung fehlerhaft");
                OnKabaBenzingErrorEvent(args);
                _isErrorOccured = true;
            }
        }
    }
}
