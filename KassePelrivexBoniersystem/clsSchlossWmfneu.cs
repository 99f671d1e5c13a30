/*
 * Holds four serial readers that follow the same two-call contract. clsSchlossWmfneu parses
 * nothing and only sends a carriage return. clsSchlossWMFneu only parses, taking three characters
 * between an 0x02 start byte and an 0x04 end byte. clsSchlossAustromat takes the three characters
 * after a 'W', and clsSchlossTagKey reads five-character "g..\r\n" replies after sending "I" with
 * CR LF. None keeps state between calls apart from the port, and exceptions caught while parsing
 * are logged and returned as "Fehler".
 */
using System;
using System.IO.Ports;
using System.Text;

namespace KassePelrivexBoniersystem
{
    class clsSchlossWmfneu : InterfaceSchloss
    {

        private SerialPort serialPort;

        public clsSchlossWmfneu(SerialPort port)
        {
            serialPort = port;
        }


        public string HandleIncomingData()
        {
            // Incoming data is never read here; the buffer is left as it is and an empty string
            // comes back.
            return string.Empty;
        }

        public string HandleOutgoingData()
        {
            try
            {
                // Buffers are cleared only on an open port, but the write is always tried; on a
                // closed port it throws and "Fehler" is returned.
                if (serialPort.IsOpen)
                {
                    serialPort.DiscardInBuffer();
                    serialPort.DiscardOutBuffer();
                }

                serialPort.Write(clsHelpFunc.ConvToString(new byte[] { 0x0D }));

                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossWmfneu"));
                return "Fehler";
            }
        }

    }

    class clsSchlossAustromat : InterfaceSchloss
    {
        private SerialPort serialPort;

        public clsSchlossAustromat(SerialPort port)
        {
            this.serialPort = port;
            // DataReceived waits for four bytes, the length of 'W' plus three characters.
            this.serialPort.ReceivedBytesThreshold = 4;
        }
    
        public string HandleIncomingData()
        {
          
            string maske = string.Empty;
            string sarea = string.Empty;

            int bytesinbuf = serialPort.BytesToRead;
            // ReadExisting consumes all available characters, decoded with the port's Encoding.
            string recstr = serialPort.ReadExisting();
            string mystr = string.Empty;

            try
            {
                // The input must contain 'W', and the text from the first 'W' on must be at least
                // four characters long. For example, "xxW012" gives "W012", while "W01" or input
                // without 'W' discards the buffer and returns "KE0".
                if (recstr.Contains("W"))
                {
                    if (recstr.Length >= 4)
                    {
                        mystr = recstr.Substring(recstr.IndexOf("W"));

                        if (!mystr.StartsWith("W") || mystr.Length < 4)
                        {
                            serialPort.DiscardInBuffer();
                            return "KE0";
                        }
                    }
                    else
                    {
                        serialPort.DiscardInBuffer();
                        return "KE0";
                    }
                }
                else
                {
                    serialPort.DiscardInBuffer();
                    return "KE0";
                }

                // mystr starts with 'W' at this point, so the area is the next three characters:
                // "W012" gives "012".
                if (mystr.Substring(0, 1) == "W")	//Startzeichen
                        sarea = mystr.Substring(1, 3);
                    else
                    serialPort.DiscardInBuffer();

                // An area of "000" is returned as "0".
                if (String.IsNullOrEmpty(sarea) || sarea == "000") return "0";

                int intresult = 0;
                // Non-numeric areas become 0, so "W0A1" returns "00". D2 only pads, so "012"
                // returns "12" and "123" stays "123".
                if (!Int32.TryParse(sarea, out intresult))
                {
                    intresult = 0;
                }

                return String.Format("{0:D2}", intresult);
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossAustromat"));
                return "Fehler";
            }
        }

        public string HandleOutgoingData()
        {
            try
            {
                

                // Nothing is sent; every call returns an empty string.
                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossWmfneu"));
                return "Fehler";
            }
        }
    }



    class clsSchlossWMFneu : InterfaceSchloss
    {

        //Steuerzeichen Texterfassung und Beendigung
        private const byte stx = 0x02;
        /// <summary>
        /// 0x04 must follow the three payload characters, while 0x02 starts recording.
        /// </summary>
        private const byte eot = 0x04;

        private SerialPort serialPort;

        public clsSchlossWMFneu(SerialPort port)
        {
            serialPort = port;
            // DataReceived waits for five bytes: start byte, three characters and end byte.
            serialPort.ReceivedBytesThreshold = 5;
        }


        public string HandleIncomingData() 
        {
            string code = string.Empty;
            string maske = string.Empty;
            byte[] inboundbuffer;
            bool recordData = false;
            

            //Mindestanzahl Bytes
            if (serialPort.BytesToRead < 5)
            { 
                // Below five bytes nothing is consumed and the frame stays buffered.
                return "KE0"; 
            }
            else
            {
                byte[] inbuffer = new byte[serialPort.BytesToRead];
                serialPort.Read(inbuffer, 0, inbuffer.Length);
                // Payload slots hold three characters and the end byte at index 3; unfilled slots
                // stay 0.
                inboundbuffer = new byte[4];

                try
                {
                    if (inbuffer.GetLength(0) >= 5)
                    {
                        int stand = 0;

                        // Recording starts after the first 0x02. Later bytes, including further
                        // 0x02, fill the four slots and the rest is ignored. For example, 0x02 '1'
                        // '2' '3' 0x04 captures "123" plus the end byte and returns "123".
                        foreach (byte c in inbuffer)
                        {
                            if (c == stx && recordData == false)
                            {
                                recordData = true;
                            }
                            else
                            {
                                if (recordData)
                                {
                                    if (stand < 4)
                                    {
                                        inboundbuffer[stand] = c;
                                        stand++;
                                    }
                                }
                            }
                        }

                        //Prüfen, ob letztes Zeichen 0x04 ist (-->Protokoll-Definition)
                        if (inboundbuffer[3] == eot)
                        {
                            //Ziffernteil
                            byte[] NumberBytes = new byte[3];
                            for (int n = 0; n < 3; n++)
                            {
                                NumberBytes[n] = inboundbuffer[n];
                            }

                            // Both branches below discard what is still buffered; "000" is logged
                            // and returned as "0".
                            string nachricht = System.Text.Encoding.GetEncoding(1252).GetString(NumberBytes);

                            if (nachricht == "000")
                            {
                                WriteLog.WriteLogFile("WMfneu: *NULL* ");
                                serialPort.DiscardInBuffer();
                                return "0";
                            }
                            else
                            {
                                serialPort.DiscardInBuffer();
                                return nachricht;
                            }
                        }
                        else
                        {

                            // A missing end byte, including when no 0x02 arrived and the slots
                            // stayed 0, discards input and returns "KE0".
                            serialPort.DiscardInBuffer();
                            return "KE0";
                        }
                    }
                    else
                    {
                        serialPort.DiscardInBuffer();
                        return "KE0";
                    }
                }
                catch(Exception ex)
                {
                    WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossWMFneu"));
                    return "Fehler";
                }
            }
        }

        public string HandleOutgoingData()
        {
            try
            {
                // Nothing is sent; every call returns an empty string.
                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossWmfneu"));
                return "Fehler";
            }
        }
    }

    class clsSchlossTagKey : InterfaceSchloss
    {

        private SerialPort serialPort;

        public clsSchlossTagKey(SerialPort port)
        {
            this.serialPort = port;
            this.serialPort.DtrEnable = true;
            this.serialPort.RtsEnable = true;
            // DataReceived waits for five characters, the length of a "g..\r\n" reply; DTR and RTS
            // are switched on when the reader is built.
            this.serialPort.ReceivedBytesThreshold = 5;
        }


        public string HandleIncomingData()
        {
            string code = string.Empty;
            string maske = string.Empty;

            int bytesinbuf = serialPort.BytesToRead;

            // ReadExisting consumes everything available, so each branch below works on the whole
            // read.
            string pushedkey = serialPort.ReadExisting();


            // The reply "gFF\r\n" is reported as "0" after clearing the buffer.
            if (pushedkey == "gFF\r\n")
            {
                if (serialPort.IsOpen) serialPort.DiscardInBuffer();

                return "0";
            }
            else if (pushedkey.Length != 5)
            {
                // A single character returns "KE" without discarding; any other length except five
                // discards input and returns "KE0".
                if (pushedkey.Length == 1)
                {
                    return "KE";
                }
                else
                {
                    if (serialPort.IsOpen) serialPort.DiscardInBuffer();
                    return "KE0";
                }
            }

            try
            {

                // A five-character read of 'g', two characters and CR LF returns the two
                // characters, e.g. "g3A\r\n" gives "3A". Any other shape discards input and
                // returns an empty string.
                if (pushedkey.Substring(0, 1) == "g" && pushedkey.Substring(3, 2) == "\r\n")
                {
                    code = pushedkey.Substring(1, 2);
                }
                else
                {
                    if (serialPort.IsOpen) serialPort.DiscardInBuffer();
                }

                return code;
            }
            catch(Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleIncomingData", ex.Message, "clsSchlossTagKeyZennolia"));
                return "Fehler";
            }
        }

        public string HandleOutgoingData()
        {
            try
            {
                serialPort.DiscardInBuffer();
                serialPort.DiscardOutBuffer();

                // Sends "I" with CR LF after clearing both buffers; on a closed port the clearing
                // throws and "Fehler" is returned.
                string eingabe = "I" + "\r\n";
                serialPort.Write(eingabe);

                return String.Empty;
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "HandleOutgoingData", ex.Message, "clsSchlossTagKeyZennolia"));
                return "Fehler";
            }
        }
    }


}
