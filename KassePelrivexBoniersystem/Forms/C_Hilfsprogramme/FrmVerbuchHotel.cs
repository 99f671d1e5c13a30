/*
 * Dialog that asks for a date range and reports it through KassePelrivexFilePCOM.WriteKasseFile,
 * either when the user presses the booking button or at once when the startup data requests
 * immediate booking. The constructor takes flags, window position and preset dates from the split
 * fields of Daten2. The Shown handler fills the date boxes and, in immediate mode, writes and
 * closes without waiting for input. Closing is accepted only after _isClosingOk has been set by a
 * write path or the close button, and the hidden main form is shown again at that point.
 */
using System;
using System.Data;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using Klik.Windows.Forms.SizeLib.v3;


namespace KassePelrivexBoniersystem.Forms.C_Hilfsprogramme
{
    public partial class FrmVerbuchHotel : Form
    {
        private PelrivexKasseDevice _MKD;
        private bool _isClosingOk = false;
        private bool _sofortVerbuchen = false;
        private bool _vollbild = false;
        private DateTime _datumVon;
        private DateTime _datumBis;
        private DateTime _tagesdatum;


        public FrmVerbuchHotel(PelrivexKasseDevice mkd)
        {
            InitializeComponent();
            _MKD = mkd;
            string[] sd = clsHelpFunc.SplittStringData(mkd.KasseDaten.Daten2);
            // Field 0 holds flag characters: position 0 enables immediate booking, position 1 full
            // screen; a field shorter than two characters makes this throw.
            char[] auto = (sd[0]).ToCharArray();
            _sofortVerbuchen = auto[0] == '1';
            _vollbild = auto[1] == '1';

            _datumVon = clsHelpFunc.GetDateFromString(sd[5].Trim());
            _datumBis = clsHelpFunc.GetDateFromString(sd[6].Trim());
            _tagesdatum = clsHelpFunc.GetDateFromString(sd[7].Trim());
            lblTagesdatum.Text = _tagesdatum.ToShortDateString();

            // Fields 1 to 4 hold sign and magnitude of the position at four times the pixel value,
            // e.g. '-' and '0400' give X = -100; GetLocation writes the same layout.
            int formPosX = int.Parse(sd[2]) / 4;
            int formPosY = int.Parse(sd[4]) / 4;
            if (sd[1].Trim() == "-") formPosX *= -1;
            if (sd[3].Trim() == "-") formPosY *= -1;
            this.StartPosition = FormStartPosition.Manual;
            this.Location = new Point(formPosX, formPosY);
            this.WindowState = _vollbild ? FormWindowState.Maximized : FormWindowState.Normal;
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Must be set before Close so that FormClosing accepts the close; 'BEENDEN' is written
            // to the device file afterwards.
            _isClosingOk = true;
            this.Close();
            KassePelrivexFilePCOM.WriteKasseFile("BEENDEN", _MKD.WS);
        }

        /// <summary>
        /// Stores the current position in the device data and encodes it as sign|magnitude pairs at
        /// four times the pixel value, e.g. X = -100 gives '-|0400'.
        /// </summary>
        private string GetLocation()
        {
            _MKD.KasseDaten.Xpos = Location.X;
            _MKD.KasseDaten.Ypos = Location.Y;
            int x = Location.X * 4;
            int y = Location.Y * 4;
            string sx = "+";
            if (x < 0) sx = "-";
            string sy = "+";
            if (y < 0) sy = "-";
            string tstr = sx + "|" + string.Format("{0:D4}", Math.Abs(x));
            string tstr2 = sy + "|" + string.Format("{0:D4}", Math.Abs(y));
            return tstr + "|" + tstr2;
        }

        private bool CheckDate(string date)
        {
            DateTime d;
            return DateTime.TryParse(date, out d);
        }

        /// <summary>
        /// Returns DateTime.Now instead of throwing when the text does not parse.
        /// </summary>
        private DateTime GetDateFromString(string data)
        {
            try
            {
                return DateTime.Parse(data);
            }
            catch
            {
                return DateTime.Now;
            }
        }

        /// <summary>
        /// Builds a six-digit yymmdd string, e.g. 5 March 2024 gives '240305'.
        /// </summary>
        private string GetDate(DateTime d)
        {
            int jahr = d.Year - 2000;
            int monat = d.Month;
            int tag = d.Day;
            string tagLang = string.Format("{0:d2}", tag);
            string monatLang = string.Format("{0:d2}", monat);
            string jahrLang = string.Format("{0:d2}", jahr);
            return jahrLang + monatLang + tagLang;
        }

        /// <summary>
        /// Selects the whole text on click so typing replaces the date; both date boxes use this
        /// handler.
        /// </summary>
        private void mskDatumVon_Click(object sender, EventArgs e)
        {
            MaskedTextBox msktb = (MaskedTextBox)sender;
            msktb.Focus();
            msktb.SelectionStart = 0;
            msktb.Select(0, msktb.Text.Length);
        }

        private void frmVerbuchHotel_Shown(object sender, EventArgs e)
        {
            // The main form stays hidden while this dialog is open and is shown again in
            // FormClosing.
            if (clsVariablen.FormHauptmaske != null) clsVariablen.FormHauptmaske.Hide();
            this.btnVerbuchung.Focus();
            if (_sofortVerbuchen)
            {
                this.mskDatumVon.Text = _datumVon.ToShortDateString();
                this.mskDatumBis.Text = _datumBis.ToShortDateString();
                // In immediate mode an unparsable date becomes an empty part, e.g. '240301|',
                // instead of stopping the write.
                string von = CheckDate(mskDatumVon.Text) ? GetDate(GetDateFromString(mskDatumVon.Text)) : string.Empty;
                string bis = CheckDate(mskDatumBis.Text) ? GetDate(GetDateFromString(mskDatumBis.Text)) : string.Empty;
                KassePelrivexFilePCOM.WriteKasseFile("OK", von + "|" + bis, _MKD.WS);
                _isClosingOk = true;
                this.Close();
            }
            else
            {
                this.mskDatumVon.Text = _datumVon.ToShortDateString();
                this.mskDatumBis.Text = _datumBis.ToShortDateString();
                this.mskDatumVon.Focus();
            }
        }

        private void btnVerbuchung_Click(object sender, EventArgs e)
        {
            string von = CheckDate(mskDatumVon.Text) ? GetDate(GetDateFromString(mskDatumVon.Text)) : string.Empty;
            // Unlike the immediate path, an invalid date here stops the write and returns focus to
            // the box.
            if (string.IsNullOrEmpty(von))
            {
                MessageBox.Show("Von-Datum wurde nicht korrekt eingegeben!");
                mskDatumVon.Focus();
                return;
            }
            string bis = CheckDate(mskDatumBis.Text) ? GetDate(GetDateFromString(mskDatumBis.Text)) : string.Empty;
            if (string.IsNullOrEmpty(bis))
            {
                MessageBox.Show("Bis-Datum wurde nicht korrekt eingegeben!");
                mskDatumBis.Focus();
                return;
            }
            // Writes status 'OK' with a range such as '240301|240331'.
            KassePelrivexFilePCOM.WriteKasseFile("OK", von + "|" + bis, _MKD.WS);
            _isClosingOk = true;
            this.Close();
        }

        private void frmVerbuchHotel_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Cancels any close that did not first set _isClosingOk, for example Alt+F4.
            if (!_isClosingOk)
            {
                e.Cancel = true;
                _isClosingOk = false;
            }
            else
            {
                if (clsVariablen.FormHauptmaske != null) clsVariablen.FormHauptmaske.Show();
            }
        }

        /// <summary>
        /// Same full selection as on click, for focus reached by keyboard.
        /// </summary>
        private void mskDatumVon_Enter(object sender, EventArgs e)
        {
            MaskedTextBox msktb = (MaskedTextBox)sender;
            msktb.Focus();
            msktb.SelectionStart = 0;
            msktb.Select(0, msktb.Text.Length);
        }
    }
}
