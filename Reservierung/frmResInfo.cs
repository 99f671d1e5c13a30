using System;
using System.Windows.Forms;

namespace TiReservationHandler
{
    /// <summary>
    /// Reservierungsinfo eines Tisches: zeigt die Reservierungen, die der Aufrufer mit SetText übergibt,
    /// eine Zeile je Reservierung.
    /// </summary>
    public partial class frmResInfo : Form
    {
        private long lTischNr;
        private DateTime dtDatum;

        public frmResInfo(long table, DateTime datum)
        {
            InitializeComponent();
            lTischNr = table;
            dtDatum = datum;
            this.Text = "Reservierungen Tisch " + lTischNr.ToString() + " ab " + dtDatum.ToShortDateString();
        }

        /// <summary>
        /// Hängt eine Reservierung (Text) an die Liste an.
        /// </summary>
        public void SetText(string text)
        {
            lbReservierungen.Items.Add(text);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
