/*
 * Collects which stored data should be deleted and sends that choice on through
 * KassePelrivexFilePCOM.WriteKasseFile, together with the WS value of the device passed in. Each
 * category checkbox has a handler that enables its date-range or table inputs and resets them to
 * defaults. The delete button turns the whole form state into one pipe-separated string via
 * GetUebergabe and writes it tagged "OK". The close button instead writes a bare "C" entry.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace KassePelrivexBoniersystem.Forms.C_Hilfsprogramme
{
    public partial class FrmLoeDaten : Form
    {
        /// <summary>
        /// Only its WS member is read, as the target for both file writes.
        /// </summary>
        PelrivexKasseDevice _MKD;
        private Boolean _isClosingOk = false;
        private Boolean _sofortVerbuchen = false;
        private Boolean _vollbild = false;
        /// <summary>
        /// Default range written into a date pair each time its checkbox toggles; 2000 is also the
        /// base year that GetDate subtracts.
        /// </summary>
        private DateTime _startDate = new DateTime(2000, 1, 1);
        private DateTime _endDate = new DateTime(2099, 12, 31);
         
        /// <summary>
        /// The designer sets no Checked value, so every checkbox starts unchecked and these lines
        /// leave all range and filter inputs disabled until their category is ticked.
        /// </summary>
        public FrmLoeDaten(PelrivexKasseDevice mkd)
        {
            InitializeComponent();
            _MKD = mkd;
            mskWeBis.Enabled = chkWareneingang.Checked;
            mskWeVon.Enabled = chkWareneingang.Checked;
            mskBdVon.Enabled = chkBdLgZt.Checked;
            mskBdBis.Enabled = chkBdLgZt.Checked;
            txtBed.Enabled = chkTiKto.Checked;
            txtTisch.Enabled = chkTiKto.Checked;
            mskSonderBis.Enabled = chkSonderTische.Checked;
            mskSonderVon.Enabled = chkSonderTische.Checked;
            mskReduplVon.Enabled = chkRechnungsduplikate.Checked;
            mskReduplBis.Enabled = chkRechnungsduplikate.Checked;
        }

        /// <summary>
        /// Close is called before the write, but the method continues after Close returns, so the
        /// "C" entry is still written.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            _isClosingOk = true;
            this.Close();
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
        }

        /// <summary>
        /// Runs on checking and unchecking alike, so the range is reset either way.
        /// ToShortDateString uses the current culture, so the text fills the 00/00/0000 mask
        /// cleanly only where that pattern has two-digit day and month and a four-digit year.
        /// </summary>
        private void chkWareneingang_CheckedChanged(object sender, EventArgs e)
        {
            mskWeBis.Enabled = chkWareneingang.Checked;
            mskWeVon.Enabled = chkWareneingang.Checked;
            mskWeVon.Text = _startDate.ToShortDateString();
            mskWeBis.Text = _endDate.ToShortDateString();
            mskWeVon.Focus();
        }

        /// <summary>
        /// Parses in the current culture; a mask left partly blank fails here, and GetUebergabe
        /// then writes "000000" for that date.
        /// </summary>
        private bool CheckDate(string date)
        {
            DateTime dt;
            return DateTime.TryParse(date, out dt);
        }
        
        /// <summary>
        /// Within GetUebergabe this is only called after CheckDate succeeded on the same text, so
        /// the DateTime.Now fallback is not reached there.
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
        /// Builds YYMMDD with a two-digit year counted from 2000, e.g. 31.12.2099 gives "991231"
        /// and 01.01.2000 gives "000101"; only years 2000 to 2099 give exactly six digits.
        /// </summary>
        private string GetDate(DateTime d)
        {
            int year = d.Year - 2000;
            int month = d.Month;
            int day = d.Day;
            return string.Format("{0:d2}", year) + string.Format("{0:d2}", month) + string.Format("{0:d2}", day);
        }

        private void chkBdLgZt_CheckedChanged(object sender, EventArgs e)
        {
            mskBdVon.Enabled = chkBdLgZt.Checked;
            mskBdBis.Enabled = chkBdLgZt.Checked;
            mskBdVon.Text = _startDate.ToShortDateString();
            mskBdBis.Text = _endDate.ToShortDateString();
            mskBdVon.Focus();
        }

        /// <summary>
        /// Wired to CheckStateChanged rather than CheckedChanged; it resets only the operator box
        /// to "0" and leaves the table box text unchanged.
        /// </summary>
        private void chkTiKto_CheckStateChanged(object sender, EventArgs e)
        {
            txtBed.Enabled = chkTiKto.Checked;
            txtTisch.Enabled = chkTiKto.Checked;
            txtBed.Text = "0";
            txtBed.Focus();
        }

        private void chkSonderTische_CheckedChanged(object sender, EventArgs e)
        {
            mskSonderBis.Enabled = chkSonderTische.Checked;
            mskSonderVon.Enabled = chkSonderTische.Checked;
            mskSonderVon.Text = _startDate.ToShortDateString();
            mskSonderBis.Text = _endDate.ToShortDateString();
            mskSonderVon.Focus();
        }

        private void chkRechnungsduplikate_CheckedChanged(object sender, EventArgs e)
        {
            mskReduplVon.Enabled = chkRechnungsduplikate.Checked;
            mskReduplBis.Enabled = chkRechnungsduplikate.Checked;
            mskReduplVon.Text = _startDate.ToShortDateString();
            mskReduplBis.Text = _endDate.ToShortDateString();
            mskReduplVon.Focus();
        }

        /// <summary>
        /// The selection is written before the form closes, so the data is taken from the controls
        /// while they still hold the user's input.
        /// </summary>
        private void btnLoeschen_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("OK", GetUebergabe(), _MKD.WS);
            _isClosingOk = true;
            this.Close();
        }

        /// <summary>
        /// Produces 22 fields joined by 21 pipes with no trailing separator: each category flag is
        /// J or N, followed by its from/to dates for four categories or by operator and table for
        /// Tische/Konten. Dates are written even when their flag is N, so the field positions never
        /// shift.
        /// </summary>
        private string GetUebergabe()
        {
            string S = "|";
            StringBuilder host = new StringBuilder();
            host.Append(chkWareneingang.Checked ? "J" : "N");
            host.Append(S);
            if (CheckDate(mskWeVon.Text))
            {
                host.Append(GetDate(GetDateFromString(mskWeVon.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }
            if (CheckDate(mskWeBis.Text))
            {
                host.Append(GetDate(GetDateFromString(mskWeBis.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }

            host.Append(chkBdLgZt.Checked ? "J" : "N");
            host.Append(S);
            if (CheckDate(mskBdVon.Text))
            {
                host.Append(GetDate(GetDateFromString(mskBdVon.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }
            if (CheckDate(mskBdBis.Text))
            {
                host.Append(GetDate(GetDateFromString(mskBdBis.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }

            host.Append(chkTiKto.Checked ? "J" : "N");
            host.Append(S);

            int bd = 0;
            long plu = 0;
            // An empty or unparsable table box leaves 0, which the label offers as all tables. Otherwise the
            // value is parsed in the current culture and scaled by 100, so "12,5" becomes 1250.
            decimal tisch;
            if (txtTisch.Text != String.Empty && decimal.TryParse(txtTisch.Text, out tisch)) plu = (Int64)(tisch * 100);
            // The operator number is padded to four digits, e.g. 7 becomes "0007"; an unparsable
            // entry gives "0000".
            host.Append((int.TryParse(txtBed.Text, out bd)) ? string.Format("{0:d4}", bd) : "0000");
            host.Append(S);
            // The scaled table value is padded to sixteen digits, e.g. 1250 becomes
            // "0000000000001250".
            host.Append(string.Format("{0:d16}", plu));
            host.Append(S);
            host.Append(chkBewegungsdateien.Checked ? "J" : "N");
            host.Append(S);
            host.Append(chkSonderTische.Checked ? "J" : "N");
            host.Append(S);
            if (CheckDate(mskSonderVon.Text))
            {
                host.Append(GetDate(GetDateFromString(mskSonderVon.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }
            if (CheckDate(mskSonderBis.Text))
            {
                host.Append(GetDate(GetDateFromString(mskSonderBis.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }

            host.Append(chkRechnungsduplikate.Checked ? "J" : "N");
            host.Append(S);
            if (CheckDate(mskReduplVon.Text))
            {
                host.Append(GetDate(GetDateFromString(mskReduplVon.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }
            if (CheckDate(mskReduplBis.Text))
            {
                host.Append(GetDate(GetDateFromString(mskReduplBis.Text)));
                host.Append(S);
            }
            else
            {
                host.Append("000000");
                host.Append(S);
            }

            host.Append(chkReservierungen.Checked ? "J" : "N");
            host.Append(S);
            host.Append(chkChipsalden.Checked ? "J" : "N");
            host.Append(S);
            host.Append(chkKassabuchdaten.Checked ? "J" : "N");
            host.Append(S);
            host.Append(chkGutscheinhistory.Checked ? "J" : "N");
            host.Append(S);
            host.Append(chkBedienerAbrechnen.Checked ? "J" : "N");
            host.Append(S);
            host.Append(chkReNull.Checked ? "J" : "N");
            return host.ToString();
        }

        /// <summary>
        /// Each assignment that changes a box's state fires that box's own handler, so ticking this
        /// resets every date range to the defaults and the operator box to "0". Unticking it clears
        /// every category. Boxes already in the target state raise no event and keep their inputs.
        /// </summary>
        private void chkAlleDaten_CheckedChanged(object sender, EventArgs e)
        {
            chkWareneingang.Checked = chkAlleDaten.Checked;
            chkBedienerAbrechnen.Checked = chkAlleDaten.Checked;
            chkBdLgZt.Checked = chkAlleDaten.Checked;
            chkBewegungsdateien.Checked = chkAlleDaten.Checked;
            chkChipsalden.Checked = chkAlleDaten.Checked;
            chkKassabuchdaten.Checked = chkAlleDaten.Checked;
            chkGutscheinhistory.Checked = chkAlleDaten.Checked;
            chkReNull.Checked = chkAlleDaten.Checked;
            chkRechnungsduplikate.Checked = chkAlleDaten.Checked;
            chkReservierungen.Checked = chkAlleDaten.Checked;
            chkSonderTische.Checked = chkAlleDaten.Checked;
            chkTiKto.Checked = chkAlleDaten.Checked;

        }
    }
}
