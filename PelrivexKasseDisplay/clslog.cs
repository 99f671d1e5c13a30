namespace Pelrivex.Kasse.Display
{
    /// <summary>
    /// Logdatei für Fehler beim Lesen der Bons; geschrieben wird über ClsWriteLog (Error.log im
    /// Display-Ordner).
    /// </summary>
    public class clslog
    {
        /// <summary>
        /// Schreiben von Fehler in Logdatei
        /// </summary>
        /// <param name="Message">Fehlermeldung mit Funktion und Stack</param>
        public static void WriteLogFile(string Message)
        {
            ClsWriteLog.WriteLogFile(Message, "GetDisplayBonsPvsw");
        }
    }
}
