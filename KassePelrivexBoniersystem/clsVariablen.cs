namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// Gemeinsame Werte der Kasse, die der (fehlende) Kassen-Host setzt. Nur die Member, die die
    /// gebauten Klassen lesen.
    /// </summary>
    static class clsVariablen
    {
        // Arbeitsplatznummer, Teil der Namen der Log-Dateien
        public static string Workstation = string.Empty;

        // Addimat-Schloss: Abfrage mit 0x39 (Assi-Programm) statt 0x31
        public static bool isAssiProg = false;

        // TMR900: Schlüssel ohne Polling, der gelesene Code wird beim nächsten Aufruf geliefert
        public static bool bNoPollingKey = false;

        // TMR900: Anfang der Meldung "Schlüssel abgezogen"; leer: Meldung mit "0000"
        public static string IButtonRemoveCode = string.Empty;

        // TMR900 als Columbus-Key 800: die Schlüsseldaten kommen aus ColumbusKeyData statt vom Port
        public static bool ColumbusKey800 = false;
        public static string ColumbusKeyData = string.Empty;
    }
}
