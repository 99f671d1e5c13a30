/*
 * Parses frames from a serial port in which an STX byte (0x02) is followed by six data bytes, an
 * end byte 0x03 and an XOR checksum of the six data bytes. A frame that passes both checks goes to
 * CalculateAddimatAssiCode. That method drops NUL characters and turns the remaining bytes into a
 * ten-digit decimal string, or handles an all-NUL payload through the shared counter. On the read
 * path every rejection and every exception returns "KE0", in most cases after discarding buffered
 * input. HandleOutgoingData writes one byte chosen by clsVariablen.isAssiProg.
 */
using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem
{
    class clsSchlossAddimatAssi : InterfaceSchloss
    {

        // Steuerzeichen Texterfassung und Beendigung
        private const string stx = "\x02";
        private const string eot = "\x03";
        /// <summary>
        /// 0x02 starts payload recording in HandleIncomingData, and 0x03 must sit at payload index
        /// 6.
        /// </summary>
        private const byte bstx = 0x02;
        private const byte beot = 0x03;


        private SerialPort AddimatPort;

        /// <summary>
        /// Incremented by each read that consumes data. An all-NUL payload gives "0" only when this
        /// has reached 2; most other outcomes reset it to 0.
        /// </summary>
        private int scounter = 0;

        public clsSchlossAddimatAssi(SerialPort port)
        {
            AddimatPort = port;
            // Raises DataReceived for each buffered byte and switches RTS and DTR on as soon as
            // the reader is built.
            AddimatPort.ReceivedBytesThreshold = 1;
            AddimatPort.RtsEnable = true;
            AddimatPort.DtrEnable = true;
        }

        //Checksummenberechnung
        private int GetChecksum(byte[] buffer)
        {
            // XOR of the byte values; for six bytes the result is 0..255 and is compared with
            // payload index 7.
            int maske = 0;

            for (int i = 0; i < buffer.Length; i++)
            {
                maske = maske ^ buffer[i].GetHashCode();
            }
            return maske;
        }

        private int CheckIfCodeIsNull(byte[] buffer)
        {
            // Sums the bytes. Since none is negative, 0 means every byte is zero, e.g. a payload
            // left untouched because no STX arrived.
            int maske = 0;

            for (int i = 0; i < buffer.Length; i++)
            {
                maske = maske + buffer[i];
            }
            return maske;
        }

        //Maske mit Code holen
        private string CalculateAddimatAssiCode(string vglcode)
        {
            string result = string.Empty;
            int value = 0;
            char[] assicode = vglcode.ToCharArray();

            try
            {
                //string in int Zeichenweise umrechnen
                foreach (char c in assicode)
                {
                    // NUL characters are dropped wherever they appear, so a payload of only NULs
                    // leaves the result empty.
                    if (c != '\x00')
                        result += c;
                }

                if (String.IsNullOrEmpty(result))
                {

                    if (this.scounter < 2)
                    {
                        if(AddimatPort.IsOpen) AddimatPort.DiscardInBuffer();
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

                    // Each remaining byte's value, not its digit, is weighted by a power of ten
                    // from the left. For example, "001234" (0x30,0x30,0x31,0x32,0x33,0x34) gives
                    // 4800000+480000+49000+5000+510+52 = 5334562, returned as "0005334562".
                    byte[] mk_array = System.Text.Encoding.GetEncoding(1252).GetBytes(result);

                    int i = mk_array.Length;

                    foreach (byte b in mk_array)
                    {
                        i--;
                        // At most six bytes of at most 255 each keep the sum at or below 28333305,
                        // so the int cannot overflow and fits the D10 format.
                        value = value + Convert.ToInt32(b) * (int)(Math.Pow(10, i));
                    }

                    // This one value is rejected as "KE0" after discarding input, although the
                    // counter was already reset above.
                    if (value == 18888870)
                    {
                        if (AddimatPort.IsOpen) AddimatPort.DiscardInBuffer();
                        return "KE0";
                    }
                    return String.Format("{0:D10}", value);
                }
            }
            catch
            {
                // Any failure here is logged with the raw payload and treated as a rejection, not
                // as "Fehler".
                WriteLog.WriteLogFile("Fehler beim Berechnen (CalculateAddimatAssi) " + vglcode);
                return "KE0";
            }
        }


        public string HandleIncomingData()
        {
            string code = string.Empty;
            string maske = string.Empty;
            byte[] inboundbuffer;
            int addimatlength;

            //2 x ?_12, 3 x ? 123456, 2 x CR LF 
            if (AddimatPort.BytesToRead < 9)
            {
                return "KE0";
            }
            else
            {
                this.scounter++;

                byte[] inbuffer = new byte[AddimatPort.BytesToRead];
                // Reads everything buffered; bytes beyond the captured payload are lost with this
                // read.
                AddimatPort.Read(inbuffer, 0, inbuffer.Length);

                // Payload slots hold six data bytes, the end byte at index 6 and the checksum at
                // index 7; unfilled slots stay 0.
                inboundbuffer = new byte[8];

                bool recordData = false;

                try
                {
                    //Mindestlänge
                    if (inbuffer.GetLength(0) > 8)
                    {
                        addimatlength = 0;

                        // Recording starts after the first 0x02. Later 0x02 bytes count as data,
                        // and bytes past the eighth recorded one are ignored. For example, 0x0D
                        // 0x02 d1..d6 0x03 cs captures d1..d6, 0x03 and cs.
                        foreach (byte c in inbuffer)
                        {
                            if (c == bstx && recordData == false)
                            {
                                recordData = true;
                            }
                            else
                            {
                                if (recordData)
                                {
                                    if (addimatlength < 8)
                                    {
                                        inboundbuffer[addimatlength] = c;
                                        addimatlength++;
                                    }
                                }
                            }
                        }
                        //Prüfen, ob letztes Zeichen 0x03 ist (-->Protokoll-Definition)
                        if (inboundbuffer[6] == beot)
                        {
                            //Ziffernteil
                            byte[] NumberBytes = new byte[6];
                            // Only the six data bytes are copied, so the end byte and checksum
                            // stay out of both the checksum and the code.
                            for (int n = 0; n < 6; n++)
                            {
                                NumberBytes[n] = inboundbuffer[n];
                            }
                            //Checksumme prüfen
                            if (inboundbuffer[7] == GetChecksum(NumberBytes))
                            {
                                // Decoding with code page 1252 keeps one character per byte, so
                                // the conversion re-encodes the same six values.
                                return CalculateAddimatAssiCode(System.Text.Encoding.GetEncoding(1252).GetString(NumberBytes));
                            }
                            else
                            {
                                if (AddimatPort.IsOpen) AddimatPort.DiscardInBuffer();
                                this.scounter = 0;
                                // The whole raw read is logged, including any bytes before the
                                // STX.
                                WriteLog.WriteLogFile("Checksumme nicht in Ordnung: " + System.Text.Encoding.GetEncoding(1252).GetString(inbuffer));
                                return "KE0";
                            }
                        }
                        else
                        {
                            //sehr alter AssiCode
                            if (CheckIfCodeIsNull(inboundbuffer) == 0)
                            {
                                // Both outcomes return "KE0" and reset the counter. An all-zero
                                // payload, as when no STX was seen, keeps the buffered input; any
                                // other payload discards it.
                                this.scounter = 0;
                                return "KE0";
                            }
                            else
                            {
                                if (AddimatPort.IsOpen) AddimatPort.DiscardInBuffer();
                                this.scounter = 0;
                                return "KE0";
                            }
                        }
                    }
                    else
                    {
                        if (AddimatPort.IsOpen) AddimatPort.DiscardInBuffer();
                        WriteLog.WriteLogFile("AddimatAssi weniger als 9 Zeichen im Buffer" + System.Text.Encoding.GetEncoding(1252).GetString(inbuffer));
                        return "KE0";
                    }
                }
                catch(Exception ex)
                {
                    // Exceptions are logged with the raw read and return "KE0" without touching
                    // the counter.
                    WriteLog.WriteLogFile("Allgemeiner Fehler AddimatAssi" + ex.Message);
                    WriteLog.WriteLogFile("AddimatCode: " + System.Text.Encoding.GetEncoding(1252).GetString(inbuffer));
                    return "KE0";
                }

            }
        }

        public string HandleOutgoingData()
        {
            try 
            {
               // A closed port gets nothing written and still returns empty. An open one is
               // cleared and sent one byte: 0x39 when clsVariablen.isAssiProg is set, otherwise
               // 0x31.
               if(AddimatPort.IsOpen) {
                    AddimatPort.DiscardInBuffer();
                    AddimatPort.DiscardOutBuffer();

                    if (clsVariablen.isAssiProg)
                       AddimatPort.Write(clsHelpFunc.ConvToString(new byte[] { 0x39 }));
                    else
                       AddimatPort.Write(clsHelpFunc.ConvToString(new byte[] { 0x31 }));
                }

                return String.Empty;
            }
            catch(Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossAddimatAssi"));
                return "Fehler";
            }

        }
    }
}
