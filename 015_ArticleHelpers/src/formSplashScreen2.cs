using System;
using System.Drawing;
using System.Windows.Forms;

namespace kahelp
{
    /// <summary>
    /// Kleines "Bitte warten"-Fenster an einer Bildschirmposition (ShowSplashScreen2), auf einem
    /// eigenen Thread wie formSplashScreen.
    /// </summary>
    public partial class formSplashScreen2 : Form
    {
        private volatile bool bSchliessen;

        public formSplashScreen2(Point location)
        {
            InitializeComponent();
            StartPosition = FormStartPosition.Manual;
            Location = location;
        }

        public void ShowSplashScreen()
        {
            if (!bSchliessen)
                Application.Run(this);
        }

        public void CloseSplashScreen()
        {
            bSchliessen = true;
            try
            {
                if (IsHandleCreated)
                    BeginInvoke(new MethodInvoker(Close));
            }
            catch (InvalidOperationException)
            {
            }
        }

        private void formSplashScreen2_Shown(object sender, EventArgs e)
        {
            // Schließen wurde verlangt, bevor das Fenster sichtbar war
            if (bSchliessen)
                Close();
        }
    }
}
