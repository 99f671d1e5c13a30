using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display.Forms
{
    /// <summary>
    /// Meldung zu einem Bon an einen Kellner: eine Zeile in MESSAGE&lt;Kellner&gt;.txt
    /// </summary>
    public partial class frmSendMessage : Form
    {
        private BonDisplayData _bon;
        private List<string> _kellnerKurz = new List<string>();

        /// <param name="bons">Artikel des Bons</param>
        /// <param name="kellner">Kellner: Kurzbezeichnung in der ersten, Name in der zweiten Spalte</param>
        /// <param name="einst">Einstellungen mit den vier Meldungstexten</param>
        public frmSendMessage(List<BonDisplayData> bons, DataTable kellner, BonDisplayEinst einst)
        {
            InitializeComponent();
            _bon = bons[0];
            lblBon.Text = "Tisch " + _bon.sTischOhneKomma + ", Bon " + _bon.BonNr.ToString();

            if (kellner != null)
            {
                foreach (DataRow row in kellner.Rows)
                {
                    _kellnerKurz.Add(row[0].ToString().Trim());
                    cmbKellner.Items.Add(row[0].ToString().Trim() + " " + row[1].ToString().Trim());
                }
            }
            //der Kellner des Bons ist vorgewählt
            if (!_kellnerKurz.Contains(_bon.KellnerKurz))
            {
                _kellnerKurz.Add(_bon.KellnerKurz);
                cmbKellner.Items.Add(_bon.KellnerKurz + " " + _bon.KellnerBez);
            }
            cmbKellner.SelectedIndex = _kellnerKurz.IndexOf(_bon.KellnerKurz);

            SetText(btnText1, einst.Messagetext1);
            SetText(btnText2, einst.Messagetext2);
            SetText(btnText3, einst.Messagetext3);
            SetText(btnText4, einst.Messagetext4);
        }

        private static void SetText(Control btn, string text)
        {
            btn.Text = text;
            btn.Visible = !string.IsNullOrEmpty(text);
        }

        private void btnText_Click(object sender, EventArgs e)
        {
            txtNachricht.Text = ((Control)sender).Text;
        }

        internal void btnSenden_Click(object sender, EventArgs e)
        {
            if (cmbKellner.SelectedIndex < 0 || txtNachricht.Text.Trim().Length == 0)
                return;

            WriteMessageFile.WriteMessageToFile(lblBon.Text + ": " + txtNachricht.Text.Trim(), _kellnerKurz[cmbKellner.SelectedIndex]);
            this.DialogResult = DialogResult.OK;
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }
    }
}
