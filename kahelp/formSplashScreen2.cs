using System.Drawing;

namespace kahelp
{
    /// <summary>
    /// Kleines "Bitte warten"-Fenster an einer Bildschirmposition (ShowSplashScreen2), auf einem
    /// eigenen Thread wie formSplashScreen.
    /// </summary>
    public class formSplashScreen2 : formSplashScreen
    {
        public formSplashScreen2(Point location)
            : base(location, new Size(240, 60))
        {
            Name = "formSplashScreen2";
        }
    }
}
