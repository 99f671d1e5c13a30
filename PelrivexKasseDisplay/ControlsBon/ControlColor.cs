using System.Drawing;

namespace Pelrivex.Kasse.Display.ControlsBon
{
    #region Class ControlColor

    /// <summary>
    /// Klasse welche die Farben für die einzelnen BonControls hält
    /// </summary>
    public class ControlColor
    {
        /// <summary>
        /// Die Vordergrundfarbe des Controls
        /// </summary>
        public Color ForeColor { get; set; }

        /// <summary>
        /// Die Hintergrundfarbe des Controls
        /// </summary>
        public Color BackColor { get; set; }

        
        /// <summary>
        /// Konstruktor um die Hintergrund und Vordergrundfarbe zu setzen
        /// </summary>
        /// <param name="b">Die Hintergrundfarbe</param>
        /// <param name="f">Die Vordergrundfarbe</param>
        public ControlColor(Color b, Color f)
        {
            // The constructor takes the background colour first and the foreground second, the
            // reverse of the property order, so callers passing (fore, back) get swapped colours
            // silently.
            ForeColor = f;
            BackColor = b;
        }


    }
    #endregion
}
