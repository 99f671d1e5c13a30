using System;
using System.Windows.Forms;

namespace Tischplan
{
    /// <summary>
    /// Namensvergabe für den nächsten Tisch: OK übernimmt nur den Namen, "Freier Tisch" übernimmt
    /// ihn und lässt den Tischplan einen freien Tisch suchen und öffnen.
    /// </summary>
    public partial class formTischname : Form
    {
        public enum enumReturnValue
        {
            Abbrechen,
            OK,
            OK_Tischsuche
        }

        private enumReturnValue returnValue;

        public formTischname()
        {
            InitializeComponent();
        }

        public enumReturnValue ReturnValue
        {
            get { return returnValue; }
        }

        public string Tischname
        {
            get { return tbTischname.Text.Trim(); }
        }

        private void formTischname_VisibleChanged(object sender, EventArgs e)
        {
            // Die Form wird wiederverwendet: bei jedem Öffnen leer und auf Abbrechen, so dass auch
            // ein Schließen von außen (Abmelden nach Zeit) nichts übernimmt.
            if (!Visible) return;
            returnValue = enumReturnValue.Abbrechen;
            tbTischname.Text = string.Empty;
            tbTischname.Focus();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            returnValue = (sender == btnTischsuche) ? enumReturnValue.OK_Tischsuche : enumReturnValue.OK;
            Close();
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            returnValue = enumReturnValue.Abbrechen;
            Close();
        }
    }
}
