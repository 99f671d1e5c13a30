using System;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display.Forms
{
    /// <summary>
    /// Zifferneingabe der Teilmenge eines Artikels, die fertig gemeldet wird
    /// </summary>
    public partial class FrmZifferneingabe : Form
    {
        private BonDisplayData _data;
        private int _uebergabemenge = 0;

        /// <summary>
        /// Eingegebene Menge (0 hebt die Auswahl auf)
        /// </summary>
        public int Uebergabemenge
        {
            get { return _uebergabemenge; }
        }

        public FrmZifferneingabe(BonDisplayData data)
        {
            InitializeComponent();
            _data = data;
            lblArtikel.Text = data.Menge.ToString() + " x " + data.ArBez;
        }

        private void btnZiffer_Click(object sender, EventArgs e)
        {
            if (lblEingabe.Text.Length < 5)
                lblEingabe.Text += ((Control)sender).Text;
        }

        private void btnC_Click(object sender, EventArgs e)
        {
            lblEingabe.Text = string.Empty;
        }

        internal void btnOK_Click(object sender, EventArgs e)
        {
            int menge = 0;
            if (lblEingabe.Text.Length > 0)
                menge = int.Parse(lblEingabe.Text);

            //mehr als bestellt kann nicht fertig werden
            if (menge > _data.Menge)
            {
                lblArtikel.Text = "Höchstens " + _data.Menge.ToString() + " x " + _data.ArBez;
                lblEingabe.Text = string.Empty;
                return;
            }
            _uebergabemenge = menge;
            this.DialogResult = DialogResult.OK;
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }
    }
}
