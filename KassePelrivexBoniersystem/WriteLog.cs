using System;
using System.IO;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// Log der Kasse: jede Meldung als Zeile mit Datum und Uhrzeit in Kasse&lt;ws&gt;.log im
    /// Arbeitsverzeichnis (ws = clsVariablen.Workstation). Nur die Aufrufe der gebauten Klassen.
    /// </summary>
    static class WriteLog
    {
        private static readonly object sperre = new object();

        public static void WriteLogFile(string text)
        {
            Schreiben(text);
        }

        public static void WriteLogFileOM(string text)
        {
            Schreiben(text);
        }

        public static void OnLogFileEvent(object sender, LogFileArgs e)
        {
            Schreiben(e.Klasse + "." + e.Methode + ": " + e.Meldung);
        }

        private static void Schreiben(string text)
        {
            // Das Log darf die Kasse nicht anhalten: ein Schreibfehler wird übergangen.
            try
            {
                lock (sperre)
                {
                    File.AppendAllText("Kasse" + clsVariablen.Workstation + ".log",
                        DateTime.Now.ToString("dd.MM.yy HH:mm:ss,fff") + " " + text + Environment.NewLine);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
