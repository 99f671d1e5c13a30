// Die Bilder der Bon-Kacheln (Resources\*.png) sind leere Platzhalter; sie liegen als eingebettete
// Ressourcen in der Assembly und werden hier bei jedem Zugriff neu gelesen.
namespace Pelrivex.Kasse.Display.Properties
{
    /// <summary>
    ///   Stark typisierte Ressourcenklasse für die Bilder der Bon-Kacheln.
    /// </summary>
    internal class Resources
    {
        internal Resources()
        {
        }

        private static System.Drawing.Bitmap Bild(string name)
        {
            return new System.Drawing.Bitmap(typeof(Resources).Assembly.GetManifestResourceStream("Pelrivex.Kasse.Display.Resources." + name + ".png"));
        }

        internal static System.Drawing.Bitmap works_icon { get { return Bild("works_icon"); } }
        internal static System.Drawing.Bitmap Norton_System_Works_icon { get { return Bild("Norton_System_Works_icon"); } }
        internal static System.Drawing.Bitmap ok { get { return Bild("ok"); } }
        internal static System.Drawing.Bitmap cancel { get { return Bild("cancel"); } }
        internal static System.Drawing.Bitmap email_open { get { return Bild("email_open"); } }
        internal static System.Drawing.Bitmap applications_alternate { get { return Bild("applications_alternate"); } }
    }
}
