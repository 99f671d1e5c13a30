using System;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display.Forms
{
    /// <summary>
    /// Bonnummer zuweisen: der Bon einer Kachel bekommt die Nummer eines anderen offenen Bons
    /// </summary>
    public partial class frmBonnummer : Form
    {
        private GetDisplayBonsPvsw _getbons;
        private BonDisplayData _bonData = null;

        /// <summary>
        /// Erster Artikel des gewählten Bons
        /// </summary>
        public BonDisplayData BonData
        {
            get { return _bonData; }
        }

        public frmBonnummer(GetDisplayBonsPvsw getbons, int tisch, decimal bon)
        {
            InitializeComponent();
            _getbons = getbons;
            lblBon.Text = "Tisch " + (tisch / 100).ToString() + ", Bon " + bon.ToString() + " zuweisen an Bon:";

            foreach (decimal offenerBon in getbons.GetOpenBons(false))
            {
                if (offenerBon != bon)
                    lbBons.Items.Add(offenerBon);
            }
        }

        internal void btnOK_Click(object sender, EventArgs e)
        {
            if (lbBons.SelectedItem == null)
                return;

            _bonData = _getbons.GetBonNummerUmbuBons((decimal)lbBons.SelectedItem);
            if (_bonData == null)
            {
                MessageBox.Show("Bon " + lbBons.SelectedItem.ToString() + " ist nicht mehr vorhanden.");
                return;
            }
            this.DialogResult = DialogResult.OK;
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }
    }
}
