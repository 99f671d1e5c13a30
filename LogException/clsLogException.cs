/*
 * Builds a timestamped error message from an exception and records it in two append-mode text logs
 * and then the Windows Application event log. Creating an instance performs the whole logging
 * step, so there is nothing to call afterwards. The ws argument becomes part of each text log file
 * name. Event log failures are swallowed, but file write errors reach the constructor's caller.
 */
using Pervasive.Data.SqlClient;
using System;
using System.IO;
using System.Diagnostics;


namespace LogException
{
    public class clsLogException
    {
        private bool isPsqlEx = false;
        private string ws = "000";
        string message = string.Empty;
        string datum = string.Empty;


        public clsLogException(Exception ex, string ws)
        {
            this.ws = ws;
            this.isPsqlEx = false;
            this.message = this.CreateLogDatum() + string.Format("Exception: {0} \n\nStack: {1}", ex.Message, ex.StackTrace);
            this.WriteIntoAsciiLog();
            this.WriteIntoLog();
        }

        public clsLogException(string text, Exception ex, string ws)
        {
            this.ws = ws;
            this.isPsqlEx = false;
            // The caller's text comes after the timestamp and before the exception details, joined
            // by " -> ".
            this.message = this.CreateLogDatum() + text + " -> " + string.Format("Exception: {0} \n\nStack: {1}", ex.Message, ex.StackTrace);
            this.WriteIntoAsciiLog();
            this.WriteIntoLog();
        }

        public clsLogException(PsqlException ex, string ws)
        {
            this.ws = ws;
            this.isPsqlEx = true;
            this.message = this.CreateLogDatum() + string.Format("Exception: {0} \n\nStack: {1}", ex.Message, ex.StackTrace);
            this.WriteIntoAsciiLog();
            this.WriteIntoLog();
        }

        private string CreateLogDatum()
        {
            DateTime now = DateTime.Now;
            // The year is shown as two digits by subtracting 2000, and D2 zero-pads every part, so
            // 9:05:03 becomes "09:05:03".
            string year = string.Format("{0:D2}", now.Year - 2000);
            string month = string.Format("{0:D2}", now.Month);
            string day = string.Format("{0:D2}", now.Day);
            string hour = string.Format("{0:D2}", now.Hour);
            string min = string.Format("{0:D2}", now.Minute);
            string sec = string.Format("{0:D2}", now.Second);
            string msec = string.Format("{0:D3}", now.Millisecond);

            // Milliseconds follow a comma and are padded to three digits, so 7 ms becomes ",007".
            this.datum = "CD:" + day + "." + month + "." + year +
               " KD:" + day + "." + month + "." + year +
               " " + hour + ":" + min + ":" + sec + "," + msec + "PW:0 ";
             return this.datum;
        }

        private void WriteIntoLog()
        {
            string PROGNAME = "MelletraX3000.Service";
           
            // Any failure, such as lacking rights to create the source, is swallowed so logging
            // never throws from here.
            try
            {
                // Create the source, if it does not already exist.
                if (!EventLog.SourceExists(PROGNAME))
                {
                    EventLog.CreateEventSource(PROGNAME, "Application");
                }

                EventLog eventLog = new EventLog();
                eventLog.Source = PROGNAME;
                eventLog.WriteEntry(message, EventLogEntryType.Error);
                eventLog.Close();
            }
            catch { }
        }

        private void WriteIntoAsciiLog()
        {
            // The fixed-directory copy is written only when that folder exists.
            if (Directory.Exists("C:\\MFSERVER"))
            {
                using (StreamWriter sw = new StreamWriter("c:\\mfserver\\kalog" + this.ws + ".log", true))
                {
                    sw.WriteLine(this.message);
                    sw.Close();
                }
            }

            // This relative path resolves against the process working directory and is written
            // every time.
            using (StreamWriter sw = new StreamWriter("kalog" + this.ws + ".log", true))
            {
                sw.WriteLine(this.message);
                sw.Close();
            }
        }
    }
}
