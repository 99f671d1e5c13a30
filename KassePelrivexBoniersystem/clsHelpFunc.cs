using System.Text;

namespace KassePelrivexBoniersystem
{
    /// <summary>
    /// Hilfsfunktionen der Kasse. Nur die Member, die die gebauten Klassen aufrufen.
    /// </summary>
    static class clsHelpFunc
    {
        // Bytes (z.B. Steuerzeichen für die Schlösser) als Zeichenkette, ein Zeichen je Byte
        public static string ConvToString(byte[] daten)
        {
            return Encoding.GetEncoding(1252).GetString(daten);
        }
    }
}
