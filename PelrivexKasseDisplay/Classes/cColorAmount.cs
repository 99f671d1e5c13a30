using System.Drawing;

namespace Pelrivex.Kasse.Display.Classes
{
    /// <summary>
    /// Klasse um die Anzahl eines Artikels mit seiner Farbe abzuspeichern
    /// </summary>
    public class cColorAmount
    {
        /// <summary>
        /// Printmenge is not range checked, so zero or negative counts are stored as given.
        /// </summary>
        private int printmenge;
        private Color backColor;
        private Color foreColor;

        /// <summary>
        /// Die Anzahl einer bestimmten Farbe
        /// </summary>
        public int Printmenge
        {
            get { return printmenge; }
            set { printmenge = value; }
        }

        /// <summary>
        /// Die Hintergrundfarbe
        /// </summary>
        public Color BackColor
        {
            // Color is a struct, so getters return copies and changing a returned value leaves the
            // stored colour untouched.
            get { return backColor; }
            set { backColor = value; }
        }

        /// <summary>
        /// Die Vordergrundfarbe
        /// </summary>
        public Color ForeColor
        {
            get { return foreColor; }
            set { foreColor = value; }
        }

        

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="menge">Menge des Produktes mit der Farbe</param>
        /// <param name="bColor">Der Hintergrundfarbe</param>
        /// <param name="fColor">Die Vordergrundfarbe</param>
        public cColorAmount(int menge, Color bColor, Color fColor)
        {
            // Parameters arrive as background then foreground, matching ControlColor, so the two
            // colour classes can be filled from the same pair in the same order.
            printmenge = menge;
            backColor = bColor;
            foreColor = fColor;
        }
    }
}
