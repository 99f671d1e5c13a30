using System;
using System.IO;

namespace Reservierung
{
    class clsWriteLog
    {
        /// <summary>
        /// Schreibt einen Eintrag in die Logdatei
        /// </summary>
        /// <param name="message">Meldung, um die es geht</param>
        /// <param name="action">Art der Meldung</param>
        public static void WriteLogFile(string message, string action)
        {
            // Any failure, such as a locked file or missing rights, is swallowed so logging never
            // interrupts the user.
            try
            {
                // The file is opened in append mode, so each call adds its entry after the
                // earlier ones; the relative name resolves against the current working
                // directory.
                using (StreamWriter sw = new StreamWriter("Reservierungen.log", true))
                {
                    sw.WriteLine(DateTime.Now.ToString() + " " + action + ": " + message);
                    sw.Close();
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
