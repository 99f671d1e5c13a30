using System;
using System.Drawing;
using System.Windows.Forms;

namespace kahelp
{
    /// <summary>
    /// "Bitte warten"-Fenster, das auf einem eigenen Thread läuft: ShowSplashScreen blockiert diesen
    /// Thread bis CloseSplashScreen (von einem anderen Thread) das Fenster schließt.
    /// </summary>
    public partial class formSplashScreen : Form
    {
        private volatile bool bSchliessen;

        /// <summary>
        /// Mittig am Bildschirm mit einem Statustext (clsSqlHandler).
        /// </summary>
        public formSplashScreen(string StatusText)
        {
            InitializeComponent();
            lblText.Text = StatusText;
        }

        /// <summary>
        /// Über dem Fenster des Aufrufers, an dessen Position und in dessen Größe.
        /// </summary>
        public formSplashScreen(Point location, Size size)
        {
            InitializeComponent();
            StartPosition = FormStartPosition.Manual;
            Location = location;
            if (!size.IsEmpty)
                Size = size;
        }

        // Eigene Nachrichtenschleife statt Application.Run: unter Mono erreicht ein BeginInvoke
        // diesen Thread nicht, solange der Hauptthread in ShowDialog steht.
        public void ShowSplashScreen()
        {
            if (bSchliessen) return;
            Show();
            while (!bSchliessen)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Close();
        }

        public void CloseSplashScreen()
        {
            bSchliessen = true;
        }

        private void formSplashScreen_Shown(object sender, EventArgs e)
        {
            // Schließen wurde verlangt, bevor das Fenster sichtbar war
            if (bSchliessen)
                Close();
        }

        /// <summary>
        /// Neuer Statustext (clsSqlHandler); läuft das Fenster schon auf seinem Thread, wird der Text dort gesetzt.
        /// </summary>
        public void UdpateStatusText(string StatusText)
        {
            try
            {
                if (IsHandleCreated)
                    BeginInvoke(new MethodInvoker(delegate { lblText.Text = StatusText; }));
                else
                    lblText.Text = StatusText;
            }
            catch (InvalidOperationException)
            {
            }
        }
    }
}
