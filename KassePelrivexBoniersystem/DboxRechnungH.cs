/*
 * Shows the payment choices for one bill at a till workstation and sends the chosen action back
 * through KassePelrivexFilePCOM.WriteKasseFile. The device constructor reads a pipe-separated
 * string from _MKD.KasseDaten.Daten2 via Einstellungen_Laden. That string hides or disables
 * buttons and radios flag by flag, fills the labels and names the four payment buttons. Each
 * action button writes a command code, mostly followed by the "form|VAT" string from
 * GetUebergabeString, then sets isClosingOK and calls Close. DboxRechnung_FormClosing cancels any
 * close that was not preceded by setting isClosingOK, and it resets the flag after every attempt.
 */
using System;
using System.Drawing;
using System.Windows.Forms;


namespace KassePelrivexBoniersystem
{
    public partial class DboxRechnungH : Form
    {
        /// <summary>
        /// Set only by the device constructor; Einstellungen_Laden and DboxRechnung_Shown both read
        /// KasseDaten from it.
        /// </summary>
        private PelrivexKasseDevice _MKD = null;
        /// <summary>
        /// Selected print form, 0 to 4, first taken from daten[6] and then from the checked radio's
        /// Tag; sent as the first part of the handover string.
        /// </summary>
        private int sFormular = 0;
        /// <summary>
        /// 1 for a VAT bill, 0 otherwise; GetUebergabeString overwrites it from chkMwst right
        /// before each send.
        /// </summary>
        private int isMwst = 0;
        /// <summary>
        /// True between Load and FormClosed; public so other code can test whether the dialog is
        /// up.
        /// </summary>
        public bool isWindowShown = false;
        /// <summary>
        /// Gate for DboxRechnung_FormClosing: every intended close sets it immediately before
        /// Close.
        /// </summary>
        private bool isClosingOK = false; 

        /// <summary>
        /// Created only when flag c[12] is not '0'; disposed in DboxRechnung_FormClosed when
        /// btnChip is visible.
        /// </summary>
        private KassePelrivexGatWriter.frmGatWriter _gatWriter = null;

        public DboxRechnungH()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Chains to this() so all controls exist before Einstellungen_Laden touches them; any
        /// exception is logged, answered with the cancel code "C" and closes the form.
        /// </summary>
        public DboxRechnungH(PelrivexKasseDevice mkd)
            : this()
        {
            try
            {
                _MKD = mkd;
                _MKD.KasseDaten.FormBringToFront = this;
                Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);

                //Farben
                this.BackColor = clsVariablen.FormBackColor;

                Einstellungen_Laden();

            }
            catch (Exception ex)
            {
                clsLogException LE = new clsLogException(ex, clsVariablen.Workstation);

                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
                // Must be set before Close, otherwise DboxRechnung_FormClosing would cancel the
                // close.
                isClosingOK = true;
                Close();
            }
        }

        /// <summary>
        /// Escape behaves like btnCancel, and Return behaves like btnZ1 only while btnZ1 is
        /// enabled, which needs a non-empty daten[7]; digit keys 1 to 4 and O select a form radio.
        /// </summary>
        private void keyboardhook_KeyDown(object sender, KeyEventArgs e)
        {
            //Abbrechen
            if (e.KeyCode == Keys.Escape)
            {
                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
                isClosingOK = true;
                Close();
            }
            //ok
            if (e.KeyCode == Keys.Return && btnZ1.Enabled)
            {
                btnZ1_Click(sender, new EventArgs());
            }
            if (e.KeyCode == Keys.NumPad1 || e.KeyCode == Keys.D1)
            {
                rdForm1.Checked = true;
            }
            if (e.KeyCode == Keys.NumPad2 || e.KeyCode == Keys.D2)
            {
                rdForm2.Checked = true;
            }
            if (e.KeyCode == Keys.NumPad3 || e.KeyCode == Keys.D3)
            {
                rdForm3.Checked = true;
            }
            if (e.KeyCode == Keys.NumPad4 || e.KeyCode == Keys.D4)
            {
                rdForm4.Checked = true;
            }
            if (e.KeyCode == Keys.O)
            {
                rdkeinForm.Checked = true;
            }
        }

        #region Daten laden / übergeben
        /// <summary>
        /// Expects at least eleven '|' fields: field 0 is a flag string, fields 1 to 6 are data and
        /// fields 7 to 10 are the payment button texts. Any missing field, short flag string or
        /// non-number throws; the exception is only logged, and every later step is skipped.
        /// </summary>
        public void Einstellungen_Laden()
        {
            try
            {
                //Einstellungen
                //0100|Ganame|Retr|Tischnr|+|Betrag|2
                string[] daten = _MKD.KasseDaten.Daten2.Split('|');
                // Flag positions: 0 intern, 1 address, 2 discount, 3 collective bill, 4 room, 5
                // all bills, 6 to 10 the form radios, 11 VAT, 12 chip reader, 13 other payment
                // types. A '0' hides or disables the control; any other character leaves the
                // designer state. Characters 0 to 11 are required, and 12 and 13 are optional.
                char[] c = daten[0].ToCharArray();
                //Buttons
                if (c[0] == '0') { btnIntern.Visible = false; }
                if (c[1] == '0') { btnAdresse.Visible = false; }
                if (c[2] == '0') { btnRabatt.Visible = false; }
                if (c[3] == '0') { btnSammelre.Visible = false; }
                if (c[4] == '0') { btnZimmer.Visible = false; }
                if (c[5] == '0') { btnAlleReBar.Visible = false; }
                //Formulare
                if (c[6] == '0') { rdForm1.Enabled = false; }
                if (c[7] == '0') { rdForm2.Enabled = false; }
                if (c[8] == '0') { rdForm3.Enabled = false; }
                if (c[9] == '0') { rdForm4.Enabled = false; }
                if (c[10] == '0') { rdkeinForm.Enabled = false; }
                //MWST-Rechnung
                if (c[11] == '0')
                {
                    // With the VAT flag '0' the box is hidden but checked, so GetUebergabeString
                    // always sends 1; otherwise the box is visible and starts unchecked.
                    chkMwst.Visible = false;
                    chkMwst.Checked = true;
                    isMwst = 1;
                }
                else
                {
                    isMwst = 0;
                    chkMwst.Checked = false;
                }
                // c[12] ==> 0 oder Comm-Port des Chipkartenlesers
                if (c.GetLength(0) > 12)
                {
                    if (c[12] == '0')
                    {
                        btnChip.Visible = false;
                    }
                    else
                    {
                        //Port gesetzt, aber vom Boniersystem nicht genutzt, wegen mehrerer Gäste
                        //Am ZahlungsTerminal herrscht alleiniges Nutzungsrecht der Chipkartenleser
                        string lesePort = string.Empty;
                        if (!string.IsNullOrEmpty(_MKD.KasseDaten.ChipLeserCom))
                        {
                            int iport;
                            if (int.TryParse(_MKD.KasseDaten.ChipLeserCom, out iport))
                            {
                                lesePort = "COM" + iport.ToString();
                            }
                        }
                        _gatWriter = new KassePelrivexGatWriter.frmGatWriter(lesePort);
                        if (_gatWriter.IsReady)
                        {
                            btnChip.Text = "CHIP";
                            btnChip.Visible = true;
                        }
                        else
                        {
                            btnChip.Visible = false;
                            MessageBox.Show("Es ist kein Chipkartenleser angeschlossen oder nicht bereit");
                        }
                    }
                }
                //c[13] für andere Zahlungsarten visible/non-visible
                if (c.GetLength(0) > 13)
                {
                    // Without a fourteenth flag character btnAndereZa keeps its designer
                    // visibility.
                    if (c[13] == '0')
                    {
                        btnAndereZa.Visible = false;
                    }
                    else
                    {
                        btnAndereZa.Visible = true;
                    }
                }

                //Daten
                //1|TEST|Ganame||0|0|3
                lblGaname.Text = daten[1].Trim();
                lblRetr.Text = daten[2].Trim();
                // daten[3] is in hundredths, e.g. "1250" becomes 12.50 in lblTisch; parsing and
                // formatting follow the current culture.
                double erg = double.Parse(daten[3]) / 100.0;
                lblTisch.Text = string.Format("{0:F2}", erg);
                string s = "+";
                s = daten[4].Trim();
                double d = double.Parse(daten[5].Trim()) / 100.0;
                // Only a sign field of exactly "-" negates the amount: "-" with "4599" shows
                // -45.99, and any other sign shows 45.99.
                if (s == "-") d = d * -1;
                lblBetrag.Text = string.Format("{0:F2}", d);
                // A value outside 0 to 4 checks no radio, but sFormular keeps it and sends it
                // unchanged.
                sFormular = int.Parse(daten[6].Trim());
                switch (sFormular)
                {
                    case 0: rdkeinForm.Checked = true; break;
                    case 1: rdForm1.Checked = true; break;
                    case 2: rdForm2.Checked = true; break;
                    case 3: rdForm3.Checked = true; break;
                    case 4: rdForm4.Checked = true; break;
                }
                // Fields 7 to 10 label btnZ1 to btnZ4; an empty field disables that payment
                // button.
                SetButtonLayout(btnZ1,daten[7].Trim());
                SetButtonLayout(btnZ2,daten[8].Trim());
                SetButtonLayout(btnZ3,daten[9].Trim());
                SetButtonLayout(btnZ4,daten[10].Trim());
            }
            catch (Exception ex)
            { clsLogException LE = new clsLogException(ex, clsVariablen.Workstation); }
        }

        /// <summary>
        /// Null or empty data clears and disables the button; any other text becomes the caption
        /// and enables it.
        /// </summary>
        private void SetButtonLayout(Button b,string data)
        {
            if (string.IsNullOrEmpty(data))
            {
                b.Text = string.Empty;
                b.Enabled = false;
            }
            else
            {
                b.Text = data;
                b.Enabled = true;
            }
        }

        private string GetUebergabeString()
        {
            // Reads the checkbox at send time, so a toggle made by the user after loading counts.
            if (chkMwst.Checked) { isMwst = 1; }
            else isMwst = 0;

            // Example: form 2 with the VAT box checked gives "2|1".
            return sFormular.ToString() + "|" + isMwst.ToString();
        }
        #endregion

        #region Buttons
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // The cancel code carries no handover string; Escape and a failing constructor send
            // the same code.
            KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
            isClosingOK = true;
            Close();
        }

        private void btnZ1_Click(object sender, EventArgs e)
        {
            // btnZ1 to btnZ4 send ZM1 to ZM4 with the handover string, so the receiver learns
            // which payment slot was chosen together with the form and the VAT choice.
            KassePelrivexFilePCOM.WriteKasseFile("ZM1", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnZ2_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ZM2", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnZ3_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ZM3", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnZ4_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ZM4", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnAlleReBar_Click(object sender, EventArgs e)
        {
            // Sends every bill as cash under code BAR with the current form and VAT choice.
            KassePelrivexFilePCOM.WriteKasseFile("BAR", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        //Formularauswahl
        private void rdForm1_CheckedChanged(object sender, EventArgs e)
        {
            // Shared by all five radios; each Tag holds the same 0 to 4 code that daten[6] uses.
            sFormular = int.Parse(((RadioButton)sender).Tag.ToString());
        }

        private void btnAdresse_Click(object sender, EventArgs e)
        {
            // ADRESSE and RABATT send only the code, so the form and VAT choice are not passed
            // with them.
            KassePelrivexFilePCOM.WriteKasseFile("ADRESSE", clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnSammelre_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("SAMMEL", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnZimmer_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ZIMMER", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnIntern_Click(object sender, EventArgs e)
        {
            // Code KI sends the bill to the internal account with the form and VAT choice.
            KassePelrivexFilePCOM.WriteKasseFile("KI", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnRabatt_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("RABATT", clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }

        private void btnAndereZa_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ZLG", GetUebergabeString(), clsVariablen.Workstation);

            isClosingOK = true;
            Close();
        }
        #endregion

        #region Ereignishandler

        private void DboxRechnung_Load(object sender, EventArgs e)
        {
            isWindowShown = true;
        }

        private void DboxRechnung_FormClosed(object sender, FormClosedEventArgs e)
        {
            // btnChip is visible only after frmGatWriter reported IsReady, so this disposes a
            // writer that was created.
            if (btnChip.Visible)
            {
                _gatWriter.Dispose();
            }
            isWindowShown = false;
        }

        private void DboxRechnung_Activated(object sender, EventArgs e)
        {
        }
        private void DboxRechnung_Deactivate(object sender, EventArgs e)
        {
        }

        private void btnChip_Click(object sender, EventArgs e)
        {
            try
            {
                // Disabled during the write so a second click cannot send CHIP twice; the finally
                // block re-enables it even after Close.
                btnChip.Enabled = false;
                KassePelrivexFilePCOM.WriteKasseFile("CHIP", GetUebergabeString(), clsVariablen.Workstation);
                isClosingOK = true;
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show("btnChip_Click DboxRechnung " + ex.Message);
            }
            finally
            {
                btnChip.Enabled = true;
            }
        }
        private void DboxRechnung_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Blocks closes not started by this form's own actions; the reset means each close
            // needs the flag set again.
            if (!isClosingOK)
                e.Cancel = true;
            isClosingOK = false;
        }

        private void DboxRechnung_Shown(object sender, EventArgs e)
        {
            // Reapplies full-screen mode and the stored position once the window is visible.
            if (_MKD.KasseDaten.Vollbild)
                this.WindowState = FormWindowState.Maximized;
            else
                this.WindowState = FormWindowState.Normal;

            this.Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);
            // Clears any flag left over from before the window appeared, so only an action taken
            // after showing can close it.
            isClosingOK = false;
            this.BringToFront();
        }
        #endregion

    }
}
