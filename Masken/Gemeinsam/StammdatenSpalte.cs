namespace Masken.Gemeinsam
{
    /// <summary>
    /// Eine Spalte, die eine Stammdatenmaske zeigt und bearbeitet: Name in der Tabelle und Überschrift
    /// im Grid, im Detaildialog und im Bericht. Die Überschrift ist der Spaltenname der Abfrage (AS ...)
    /// und darf daher keine Leer- oder Sonderzeichen enthalten.
    /// </summary>
    public class StammdatenSpalte
    {
        public string Name;
        public string Ueberschrift;
        /// <summary>0/1-Spalte: im Grid als Häkchen (CAST AS BIT), im Dialog als Kontrollkästchen.</summary>
        public bool Schalter;
        /// <summary>Wird gezeigt, aber nicht geschrieben.</summary>
        public bool NurLesen;

        public StammdatenSpalte(string name, string ueberschrift)
        {
            Name = name;
            Ueberschrift = ueberschrift;
        }

        public StammdatenSpalte(string name, string ueberschrift, bool schalter) : this(name, ueberschrift)
        {
            Schalter = schalter;
        }

        public StammdatenSpalte(string name, string ueberschrift, bool schalter, bool nurLesen) : this(name, ueberschrift, schalter)
        {
            NurLesen = nurLesen;
        }
    }
}
