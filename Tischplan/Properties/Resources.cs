// Die Bilder des Tischplans (Resources\*.png, *.ico) sind leere Platzhalter; sie liegen als
// eingebettete Ressourcen in der Assembly und werden hier bei jedem Zugriff neu gelesen.
namespace Tischplan.Properties
{
    /// <summary>
    ///   Stark typisierte Ressourcenklasse für die Bilder des Tischplans.
    /// </summary>
    internal class Resources
    {
        internal Resources()
        {
        }

        private static System.IO.Stream Lesen(string datei)
        {
            return typeof(Resources).Assembly.GetManifestResourceStream("Tischplan.Resources." + datei);
        }

        private static System.Drawing.Bitmap Bild(string name)
        {
            return new System.Drawing.Bitmap(Lesen(name + ".png"));
        }

        private static System.Drawing.Icon Symbol(string name)
        {
            return new System.Drawing.Icon(Lesen(name + ".ico"));
        }

        internal static System.Drawing.Bitmap hotel_bed { get { return Bild("hotel_bed"); } }
        internal static System.Drawing.Bitmap ico_info { get { return Bild("ico_info"); } }
        internal static System.Drawing.Bitmap people { get { return Bild("people"); } }
        internal static System.Drawing.Bitmap table { get { return Bild("table"); } }
        internal static System.Drawing.Icon res_offen_small { get { return Symbol("res_offen_small"); } }
        internal static System.Drawing.Icon res_offen_privat_small { get { return Symbol("res_offen_privat_small"); } }
        internal static System.Drawing.Icon res_offen_kur_small { get { return Symbol("res_offen_kur_small"); } }
        internal static System.Drawing.Icon res_versp_small { get { return Symbol("res_versp_small"); } }
        internal static System.Drawing.Icon res_ueberf_small { get { return Symbol("res_ueberf_small"); } }
        internal static System.Drawing.Icon res_angek_small { get { return Symbol("res_angek_small"); } }
    }
}
