/*
 * Helpers shared by the message classes: a wrapping two-digit audit counter, a 14-digit timestamp
 * and appending log writers. Every message built in the process takes its number from one static
 * counter. Log lines go to a file in the current directory and, when C:\MFSERVER exists, also to a
 * copy there.
 */
using System;
using System.Windows.Forms;
using System.Management;
using System.IO;


namespace IPelrivexEcomaticDispenser.Classes
{
    class clsHelp
    {

        /// <summary>
        /// Holds the last number handed out; it starts at 0, so the first number returned is 01.
        /// </summary>
        public static int Auditnumber = 0;

        /// <summary>
        /// Inserted into both log file names, giving kalog000.log by default.
        /// </summary>
        public static string WS = "000";

        public static string GetAuditnumber()
        {
            // Keeps results in 01..99 on this path: at 98 the next number is 99, and at 99 it
            // wraps to 01.
            if ((Auditnumber >= 99))
                Auditnumber = 1;
            else
                Auditnumber += 1;

            return string.Format("{0:D2}", Auditnumber);
        }

        /// <summary>
        /// The result is 14 digits (4+2+2+2+2+2) for a four-digit year, matching the timestamp
        /// width the message parsers read from index 3.
        /// </summary>
        public static string GetTimeStampFormated()
        {
            //ZF 014 tttt MM tT hh mm ss
            string retString = string.Format("{0:D4}", DateTime.Now.Year) +
                string.Format("{0:D2}", DateTime.Now.Month) +
                string.Format("{0:D2}", DateTime.Now.Day) +
                string.Format("{0:D2}", DateTime.Now.Hour) +
                string.Format("{0:D2}", DateTime.Now.Minute) +
                string.Format("{0:D2}", DateTime.Now.Second);
            return retString;
        }

        private static string CreateLogDatum()
        {
            DateTime dt = DateTime.Now;
            string jj = string.Format("{0:D2}", (dt.Year - 2000));
            string mm = string.Format("{0:D2}", dt.Month);
            string tt = string.Format("{0:D2}", dt.Day);
            string HH = string.Format("{0:D2}", dt.Hour);
            string MM = string.Format("{0:D2}", dt.Minute);
            string ss = string.Format("{0:D2}", dt.Second);
            string msss = string.Format("{0:D3}", dt.Millisecond);
            // Gives a prefix shaped like "CD:tt.mm.jj KD:tt.mm.jj HH:MM:ss,mss PW:0 ", with the
            // same date twice.
            return 
                ("CD:" + tt + "." + mm + "." + jj + " KD:" + tt + "." + mm + "." + jj + " " + HH + ":" + MM + ":" + ss + "," + msss + "PW:0 ");
        }

        /// <summary>
        /// Appends the message unchanged to the local log, but with the CreateLogDatum prefix to
        /// the C:\MFSERVER copy.
        /// </summary>
        public static void WriteIntoAsciiLog(string message)
        {
            // localer Dateiname
            using (StreamWriter writer = new StreamWriter("kalog" + WS + ".log", true))
            {
                writer.WriteLine(message);
                writer.Close();
            }
            if (Directory.Exists(@"C:\MFSERVER"))
            {
                using (StreamWriter writer = new StreamWriter(@"c:\mfserver\kalog" + WS +".log", true))
                {
                    writer.WriteLine(CreateLogDatum() + " " + message);
                    writer.Close();
                }
            }

            
        }

        public static void WriteIntoAsciiLog(Exception ex)
        {
            using (StreamWriter writer = new StreamWriter("kalog" + WS + ".log", true))
            {
                writer.WriteLine(CreateLogDatum() + " Meldung: " + ex.Message + " Stack: " + ex.StackTrace);
                writer.Close();
            }

            if (Directory.Exists(@"C:\MFSERVER"))
            {
                using (StreamWriter writer = new StreamWriter(@"c:\mfserver\kalog" + WS + ".log", true))
                {
                    writer.WriteLine(CreateLogDatum() + " Meldung: " + ex.Message + " Stack: " + ex.StackTrace);
                    writer.Close();
                }
            }
        }

        public static void WriteLogFile(Exception paramEx)
        {
            try
            {
                using (StreamWriter writer = new StreamWriter("enomaticError.log"))
                {
                }
            }
            catch (IOException)
            {
            }
            catch (Exception)
            {
            }
        }
    }
}
