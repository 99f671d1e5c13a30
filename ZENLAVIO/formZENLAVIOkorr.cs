/*
 * Asks for a date range for repeating the daily closing and closes with OK only when the start
 * date is not after the end date.
 */
using System;
using System.Windows.Forms;

namespace ZENLAVIO
{
    /// <summary>
    /// Zeitraum für die Korrektur (Wiederholung des Tagesabschlusses).
    /// </summary>
    public partial class formZENLAVIOkorr : Form
    {
        public formZENLAVIOkorr()
        {
            InitializeComponent();
        }

        public DateTime DatumVon
        {
            get { return udtDatumVon.DateTime.Date; }
            set { udtDatumVon.DateTime = value; }
        }

        public DateTime DatumBis
        {
            get { return udtDatumBis.DateTime.Date; }
            set { udtDatumBis.DateTime = value; }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Both dates are compared without their time of day. An inverted range keeps the
            // dialog open and focuses the start date, while equal dates pass.
            if (DatumVon > DatumBis)
            {
                udtDatumVon.Focus();
                return;
            }
            DialogResult = DialogResult.OK;
        }
    }
}
