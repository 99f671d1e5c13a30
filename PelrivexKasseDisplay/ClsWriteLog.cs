using System;

using System.IO;

namespace Pelrivex.Kasse.Display
{
    /// <summary>
    /// Logging must never throw, so every failure is swallowed.
    /// </summary>
    public class ClsWriteLog
    {
        /// <summary>
        /// Schreiben von Fehler in Logdatei
        /// </summary>
        /// <param name="Message">Fehlermeldung</param>
        /// <param name="func">Auftreten Fehler in welcher Funktion</param>
        public static void WriteLogFile(string Message, string func)
        {

            StreamWriter sw = null;
            try
            {
                // Written to the display folder and appended, in the writer's default UTF-8
                // encoding.
                sw = new System.IO.StreamWriter(Variablen.PfadKdisp + @"\Error.log", true);
                sw.WriteLine(System.DateTime.Now.ToLongDateString() + " " + System.DateTime.Now.ToLongTimeString() + " " + Message + " Funktion: " + func);
            }
            catch (Exception)
            {
                // Closing here and again in finally is harmless, because a second Close does
                // nothing.
                if (sw != null) sw.Close();
            }
            finally
            {

                if (sw != null) sw.Close();
            }
        }

        /// <summary>
        /// Schreiben von Fehler in Logdatei  -- controle file
        /// </summary>
        /// <param name="Message">Fehlermeldung</param>
        /// <param name="func">Auftreten Fehler in welcher Funktion</param>
        public static void WriteLogFile2(string Message, string func)
        {

            StreamWriter sw = null;
            try
            {
                // A relative path, so this log follows the working directory, not the display
                // folder.
                sw = new System.IO.StreamWriter("Kdisp.log", true);
                sw.WriteLine(System.DateTime.Now.ToLongDateString() + " " + System.DateTime.Now.ToLongTimeString() + " " + Message + " Funktion: " + func);
            }
            catch (Exception)
            {
                if (sw != null) sw.Close();
            }
            finally
            {

                if (sw != null) sw.Close();
            }
        }
    }
}
