using System;
using System.IO;
using System.Text;

namespace SolroNex
{
    /// <summary>
    /// Fehlerprotokoll der Hogatex-Schnittstelle: jede Ausnahme wird an hogatex.log im
    /// Arbeitsverzeichnis angehängt (Datum Uhrzeit: Meldung Stack: ...).
    /// </summary>
    public static class WriteLogFile
    {
        public static void WriteLog(Exception ex)
        {
            using (StreamWriter sw = new StreamWriter("hogatex.log", true, Encoding.Default))
            {
                sw.WriteLine(DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + ": " + ex.Message + " Stack: " + ex.StackTrace);
            }
        }
    }
}
