/*
 * Reads a frame of eight ASCII digits plus a one-byte XOR checksum from a serial port. It returns
 * the digits, "0" for a confirmed all-zero code, "KE0" when the data is short or fails the checks,
 * or "Fehler" after a logged exception. HandleOutgoingData clears both port buffers and sends "?"
 * and a carriage return. The two methods share only the port; the counter field is used by the
 * read path alone.
 */
using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem.Schloesser
{
    class clsSchlossDialock : InterfaceSchloss
    {
        private SerialPort serialPort;
        /// <summary>
        /// Counts reads that consumed data since the last reset. A zero code gives "0" only once
        /// this reaches 2, so the first zero frame is dropped as "KE0" and a second one in a row is
        /// accepted.
        /// </summary>
        private int scounter = 0;

        public clsSchlossDialock(SerialPort adsport)
        {
            this.serialPort = adsport;
            // DataReceived is raised as soon as one byte is buffered, so partial frames are
            // possible; the 10-byte check below waits for more.
            this.serialPort.ReceivedBytesThreshold = 1;
        }
        //Checksummenberechnung
        private int GetChecksum(byte[] buffer)
        {
            // XOR of the byte values, since Byte.GetHashCode returns the value; for "12345678" the
            // bytes 0x31..0x38 give 0x08.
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

            // Below 10 bytes nothing is read and the counter is untouched, so a partial frame
            // stays buffered for a later call.
            if (serialPort.BytesToRead < 10)
            {
                return "KE0";
            }
            else
            {
                this.scounter++;


                byte[] inbuffer = new byte[serialPort.BytesToRead];
                serialPort.Read(inbuffer, 0, inbuffer.Length);
                // Code page 1252 maps each byte to one character, so character offsets equal byte
                // offsets.
                string pushedkey = System.Text.Encoding.GetEncoding(1252).GetString(inbuffer);

                try
                {

                    bool bresult = false;
                    int iresult = 0;

                    // The code is set only when the first eight characters parse as an Int32;
                    // otherwise it stays empty and the frame is rejected below.
                    if (Int32.TryParse(pushedkey.Substring(0, 8), out iresult))
                    {
                        code = pushedkey.Substring(0, 8);
                        bresult = true;
                    }
                    else
                        bresult = false;

                    // The ninth byte carries the checksum sent with the code.
                    int recchecksum = inbuffer[8];
                    int checksum   = GetChecksum(System.Text.Encoding.GetEncoding(1252).GetBytes(code));

                    if (recchecksum == checksum && bresult == true)
                    {
                        if (code == "00000000")
                        {
                            if (this.scounter < 2)
                            {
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
                    else
                    {
                        // A bad checksum or an unparsable code also resets the counter, so a
                        // pending zero confirmation starts over.
                        this.scounter = 0;
                        if (serialPort.IsOpen) serialPort.DiscardInBuffer();
                        return "KE0";
                    }
                 }
                catch(Exception ex)
                {
                    WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossDialock"));
                    return "Fehler";
                }
            }
        }

        public string HandleOutgoingData()
        {
            try
            {
                // Stale bytes are dropped before the request is written; on a closed port these
                // calls throw, which is logged and returned as "Fehler".
                serialPort.DiscardInBuffer();
                serialPort.DiscardOutBuffer();


                string eingabe = "?" + "\r";
                serialPort.Write(eingabe);

            
                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossDialock"));
                return "Fehler";
            }
        }
    }



}
