/*
 * Reads a frame that starts with ESC 'a' and carries a 12-character code at offsets 3 to 14. It
 * returns the code, "0" for a confirmed all-zero code, or "KE0". Exceptions during parsing discard
 * input, are logged and also return "KE0". HandleOutgoingData clears both port buffers and writes
 * a single carriage-return byte.
 */
using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem
{
    class clsSchlossAds : InterfaceSchloss
    {
        private SerialPort serialPort;
        /// <summary>
        /// Counts reads that consumed data. An all-zero code gives "0" only when this has reached
        /// 2; every other completed parse resets it.
        /// </summary>
        private int scounter = 0;

        public clsSchlossAds(SerialPort adsport)
        {
            this.serialPort = adsport;
            // DataReceived waits until 15 bytes, the full frame length, are buffered.
            this.serialPort.ReceivedBytesThreshold = 15;
        }
        //Checksummenberechnung
        private int GetChecksum(byte[] buffer)
        {
            int maske = 0;

            for (int i = 0; i < buffer.Length; i++)
            {
                maske = maske ^ buffer[i].GetHashCode();
            }
            return maske;
        }
        public string HandleIncomingData()
        {
            string code = string.Empty;
            string maske = string.Empty;

            //ESC a xxxxxxxxxxxx (15 Bytes)
            if (serialPort.BytesToRead < 15)
            {
                // Each short call is logged; nothing is read, so the bytes stay for the next call.
                WriteLog.WriteLogFile("Weniger als 15 Zeichen im Buffer");
                return "KE0";
            }
            else
            {
                this.scounter++;

                // Reads all buffered bytes; anything after offset 14 is dropped with this read.
                byte[] inbuffer = new byte[serialPort.BytesToRead];
                serialPort.Read(inbuffer, 0, inbuffer.Length);
                string pushedkey = System.Text.Encoding.GetEncoding(1252).GetString(inbuffer);

                try
                {

                    string keycode = "\x1b\x61"; //ESC a
                    // A wrong prefix always returns the retry marker and resets the counter.
                    if (pushedkey.Substring(0, 2) !=  keycode) 
                    {
                        if (this.scounter < 2)
                        {
                            if(serialPort.IsOpen) serialPort.DiscardInBuffer();
                            this.scounter = 0;
                            return "KE0";
                        }
                        else
                        {
                            if(serialPort.IsOpen) serialPort.DiscardInBuffer();
                            this.scounter = 0;
                            return "KE0";
                        }
                    }

                    // Offset 2 is skipped, so ESC 'a' x "123456789012" yields "123456789012".
                    code = pushedkey.Substring(3, 12);

                    if (code == "000000000000")
                    {
                        if (this.scounter < 2)
                        {
                            // On the first zero frame input is discarded and the counter kept at
                            // 1, so a second zero frame returns "0".
                            if (serialPort.IsOpen) serialPort.DiscardInBuffer();
                            return "KE0";
                        }
                        else
                        {
                            this.scounter = 0;
                            return "0";
                        }
                    }
                    else
                    {
						this.scounter = 0;
						return code;
                    }
                 }
                catch(Exception ex)
                {
                    if (serialPort.IsOpen) serialPort.DiscardInBuffer();
                    WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossAds"));
                    return "KE0";
                }
            }
        }

        public string HandleOutgoingData()
        {
            try
            {

                // These calls are not guarded by IsOpen; on a closed port they throw, which is
                // logged and returned as "Fehler".
                serialPort.DiscardInBuffer();
                serialPort.DiscardOutBuffer();
                serialPort.Write(clsHelpFunc.ConvToString(new byte[] { 0x0D }));

                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossAds"));
                return "Fehler";
            }
        }
    }



}
