using System;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// Daten eines Fehlers für WriteLog.OnLogFileEvent: Ausnahme, Methode, Meldung und Klasse.
    /// </summary>
    public class LogFileArgs : EventArgs
    {
        public readonly Exception Fehler;
        public readonly string Methode;
        public readonly string Meldung;
        public readonly string Klasse;

        public LogFileArgs(Exception fehler, string methode, string meldung, string klasse)
        {
            Fehler = fehler;
            Methode = methode;
            Meldung = meldung;
            Klasse = klasse;
        }
    }
}
