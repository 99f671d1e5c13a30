/*
 * Runs a cash-count entry dialog. For EUR and CHF, the user types how many of each banknote and
 * coin they have. Leaving such a field multiplies each count by its face value and writes the
 * rounded sum into that currency's total row. Other currencies in the list get their totals typed
 * in directly. The constructor labels up to eight total rows from the shared list of short
 * currency names. Shown then checks the first currency's radio button if it is EUR or CHF, which
 * brings that denomination panel forward. An on-screen keypad types into the last focused text box
 * through SendKeys, restoring the caret position that textBox_Leave saved.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using XTextBox;
using Infragistics.Win.Misc;

namespace KAPRBASQL
{
    public partial class formKAPRBASQListeingabe : Form
    {
        /// <summary>
        /// Keypad button that raised the current btn_Click; it is read only within that handler.
        /// </summary>
        private Button btn;
        /// <summary>
        /// Text box that last received focus and that the keypad types into. textBox_Enter sets it
        /// and reformats the previous box when it changes.
        /// </summary>
        private XTextBox.XTextBox xtb;
        /// <summary>
        /// Caret position saved on leaving a text box. Clicking a keypad button moves focus to the
        /// button, so btn_Click needs this to put the caret back before sending keys.
        /// </summary>
        private int iSelectionStart;
        private int iSelectionLength;
        private int iBedNr;
        public bool bOK;
        /// <summary>
        /// Short currency names in display order: entry i-1 becomes the label of total row i, for i
        /// up to 8.
        /// </summary>
        private List<string> sListWaehrungKurz;
        /// <summary>
        /// True once the text in the current box has been selected on entry. It stops
        /// textBox_MouseUp from selecting all again, so only the first click after entering selects
        /// everything. textBox_Leave resets it.
        /// </summary>
        private bool bAlreadyFocused;
        /// <summary>
        /// Set while the keypad refocuses a text box, so that textBox_Enter does not select all.
        /// With the text selected, the sent character would replace the whole content instead of
        /// being inserted at the caret.
        /// </summary>
        private bool bSendKeys;
        #region Vom Designer generierter Code

        private Button btn7;
        private Button btn8;
        private Button btn9;
        private Button btn6;
        private Button btn5;
        private Button btn4;
        private Button btn3;
        private Button btn2;
        private Button btn1;
        private Button btn0;
        private Button btnC;
        private Button btnOK;
        private Button btnAbbrechen;
        private XTextBox.XTextBox xtbGesamt_1;
        private Button btnDecSep;
        private Button btnBack;
        private UltraGroupBox uGroupBox1;
        private GroupBox groupBoxEUR;
        private XTextBox.XTextBox xtbEuro_500;
        private XTextBox.XTextBox xtbEuro_200;
        private XTextBox.XTextBox xtbEuro_100;
        private XTextBox.XTextBox xtbEuro_50;
        private XTextBox.XTextBox xtbEuro_5;
        private XTextBox.XTextBox xtbEuro_20;
        private XTextBox.XTextBox xtbEuro_10;
        private PictureBox pictureBoxEuro_5;
        private PictureBox pictureBoxEuro_500;
        private PictureBox pictureBoxEuro_200;
        private PictureBox pictureBoxEuro_100;
        private PictureBox pictureBoxEuro_50;
        private PictureBox pictureBoxEuro_20;
        private PictureBox pictureBoxEuro_10;
        private UltraLabel ultraLabel1;
        private UltraLabel ulblEuro_500;
        private UltraLabel ulblEuro_200;
        private UltraLabel ulblEuro_100;
        private UltraLabel ulblEuro_50;
        private UltraLabel ulblEuro_20;
        private UltraLabel ulblEuro_10;
        private UltraLabel ulblEuro_5;
        private UltraLabel ultraLabel17;
        private UltraLabel ulblEuro_2;
        private PictureBox pictureBoxEuro_2;
        private XTextBox.XTextBox xtbEuro_2;
        private UltraLabel ulblEuro_1;
        private UltraLabel ulblEuroCent_50;
        private UltraLabel ulblEuroCent_20;
        private UltraLabel ulblEuroCent_10;
        private UltraLabel ulblEuroCent_5;
        private UltraLabel ulblEuroCent_2;
        private XTextBox.XTextBox xtbEuroCent_1;
        private UltraLabel ulblEuroCent_1;
        private PictureBox pictureBoxEuro_1;
        private PictureBox pictureBoxEuroCent_50;
        private PictureBox pictureBoxEuroCent_20;
        private PictureBox pictureBoxEuroCent_10;
        private PictureBox pictureBoxEuroCent_5;
        private PictureBox pictureBoxEuroCent_2;
        private PictureBox pictureBoxEuroCent_1;
        private XTextBox.XTextBox xtbEuro_1;
        private XTextBox.XTextBox xtbEuroCent_50;
        private XTextBox.XTextBox xtbEuroCent_20;
        private XTextBox.XTextBox xtbEuroCent_10;
        private XTextBox.XTextBox xtbEuroCent_5;
        private XTextBox.XTextBox xtbEuroCent_2;
        private GroupBox groupBoxCHF;
        private UltraLabel ultraLabel18;
        private UltraLabel ulblCHF_5;
        private UltraLabel ulblCHF_2;
        private UltraLabel ulblCHF_1;
        private UltraLabel ulblCHF_halb;
        private UltraLabel ulblCHF_Rp_20;
        private UltraLabel ulblCHF_Rp_10;
        private XTextBox.XTextBox xtbCHF_Rp_5;
        private UltraLabel ulblCHF_Rp_5;
        private PictureBox pictureBoxCHF_5;
        private PictureBox pictureBoxCHF_2;
        private PictureBox pictureBoxCHF_1;
        private PictureBox pictureBoxCHF_halb;
        private PictureBox pictureBoxCHF_Rp_20;
        private PictureBox pictureBoxCHF_Rp_10;
        private PictureBox pictureBoxCHF_Rp_5;
        private XTextBox.XTextBox xtbCHF_5;
        private XTextBox.XTextBox xtbCHF_2;
        private XTextBox.XTextBox xtbCHF_1;
        private XTextBox.XTextBox xtbCHF_halb;
        private XTextBox.XTextBox xtbCHF_Rp_20;
        private XTextBox.XTextBox xtbCHF_Rp_10;
        private UltraLabel ulblCHF_1000;
        private UltraLabel ulblCHF_200;
        private UltraLabel ulblCHF_100;
        private UltraLabel ulblCHF_50;
        private UltraLabel ulblCHF_20;
        private XTextBox.XTextBox xtbCHF_10;
        private UltraLabel ulblCHF_10;
        private PictureBox pictureBoxCHF_1000;
        private PictureBox pictureBoxCHF_200;
        private PictureBox pictureBoxCHF_100;
        private PictureBox pictureBoxCHF_50;
        private PictureBox pictureBoxCHF_20;
        private UltraLabel ultraLabel34;
        private PictureBox pictureBoxCHF_10;
        private XTextBox.XTextBox xtbCHF_1000;
        private XTextBox.XTextBox xtbCHF_200;
        private XTextBox.XTextBox xtbCHF_100;
        private XTextBox.XTextBox xtbCHF_50;
        private XTextBox.XTextBox xtbCHF_20;
        private RadioButton rbCHF;
        private RadioButton rbEUR;
        private CheckBox cbGesamtEUR;
        private Label lblGesamt_8;
        private Label lblGesamt_7;
        private Label lblGesamt_6;
        private Label lblGesamt_5;
        private Label lblGesamt_4;
        private Label lblGesamt_3;
        private Label lblGesamt_2;
        private Label lblGesamt_1;
        private XTextBox.XTextBox xtbGesamt_8;
        private XTextBox.XTextBox xtbGesamt_7;
        private XTextBox.XTextBox xtbGesamt_6;
        private XTextBox.XTextBox xtbGesamt_5;
        private XTextBox.XTextBox xtbGesamt_4;
        private XTextBox.XTextBox xtbGesamt_3;
        private XTextBox.XTextBox xtbGesamt_2;
        private GroupBox groupBoxWaehrungen;
        private CheckBox cbGesamtCHF;
        private UltraLabel ultraLabel28;
        private UltraLabel ultraLabel19;

        private IContainer components = null;

        #endregion

        public formKAPRBASQListeingabe(int BedNr)
        {
            InitializeComponent();

            this.iBedNr = BedNr;

            sListWaehrungKurz = formKAPRBASQL.help.WaehrungenKurzBez;

            #region Anordnung der Waehrungen

            // Rows beyond the number of currencies are hidden, e.g. with three currencies rows 4
            // to 8 are hidden. Currencies past the eighth get no row.
            for (int i = 1; i <= 8; i++)
            {
                if (i > sListWaehrungKurz.Count)
                {
                    this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Visible = false;
                    this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Visible = false;
                }
                else
                {
                    this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Text = sListWaehrungKurz[i-1];
                    // EUR and CHF total boxes start disabled because their totals come from the
                    // denomination panels. They only become editable when the matching total
                    // checkbox is ticked. The radio buttons are only shown for currencies in the
                    // list.
                    if (sListWaehrungKurz[i - 1] == "EUR")
                    {
                        this.rbEUR.Visible = true;
                        this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Enabled = false;
                    }
                    if (sListWaehrungKurz[i - 1] == "CHF")
                    {
                        this.rbCHF.Visible = true;
                        this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Enabled = false;
                    }
                }
            }

            // Example: with the list CHF, USD, EUR, CHF has index 0, before EUR at index 2. The
            // CHF radio button moves to the EUR button's place and EUR shifts right by CHF's width
            // plus 6 pixels. With EUR before CHF, or with only EUR, the layout stays as designed.
            // With only CHF, CHF takes the EUR slot.
            if (sListWaehrungKurz.Contains("CHF") && (!sListWaehrungKurz.Contains("EUR") || sListWaehrungKurz.IndexOf("CHF") < sListWaehrungKurz.IndexOf("EUR")))
            {
                // "CHF|EUR" oder "CHF|...|EUR" -> nicht "EUR|CHF" oder weitere Währungen
                this.rbCHF.Location = this.rbEUR.Location;
                this.rbEUR.Left += this.rbCHF.Width + 6;
            }
            #endregion

            XTextBox_alle_formatieren();

            // The decimal key is labelled with the main form's separator, so the keypad types that
            // same character into the fields.
            btnDecSep.Text = formKAPRBASQL.sDecSep;

            this.bOK = false;
        }

        /// <summary>
        /// Checking the radio button here rather than in the constructor lets its CheckedChanged
        /// handler run while the form is visible, so its Focus calls can take effect. If the first
        /// currency is neither EUR nor CHF, no radio button is checked.
        /// </summary>
        private void formKAPRBASQListeingabe_Shown(object sender, EventArgs e)
        {
            if (sListWaehrungKurz.Count > 0)
            {
                if (sListWaehrungKurz[0] == "EUR") this.rbEUR.Checked = true;
                if (sListWaehrungKurz[0] == "CHF") this.rbCHF.Checked = true;
            }
        }


        /// <summary>
        /// Formats every text box directly inside uGroupBox1 and one level down inside its group
        /// boxes. Text boxes nested deeper are not reached.
        /// </summary>
        private void XTextBox_alle_formatieren()
        {
            foreach (Control control in this.uGroupBox1.Controls)
            {
                if (control is XTextBox.XTextBox)
                {
                    ((XTextBox.XTextBox)control).FormateXTextBox();
                }
                else if (control is GroupBox)
                {
                    foreach (Control control2 in control.Controls)
                    {
                        if (control2 is XTextBox.XTextBox)
                        {
                            ((XTextBox.XTextBox)control2).FormateXTextBox();
                        }
                        else
                        {
                            // nichts tun
                            continue;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// CheckedChanged also fires for the button being unchecked, so only the newly checked one
        /// acts. It shows the EUR panel over the CHF panel. Focus goes to the EUR total row when
        /// direct-total mode is ticked, otherwise to the first denomination field.
        /// </summary>
        private void rbEUR_CheckedChanged(object sender, EventArgs e)
		{
			if (((RadioButton)sender).Checked)
			{
                this.groupBoxCHF.Visible = false;
                this.groupBoxEUR.Visible = true;
				this.groupBoxEUR.BringToFront();                
                if (this.cbGesamtEUR.Checked)
                {
                    // Finds the row whose label reads EUR; only the first match is used.
                    for (int i = 1; i <= 8; i++)
                    {
                        if (this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Text == "EUR")
                        {
                            this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Focus();
                            ((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).SelectAll();
                            break;
                        }
                    }
                }
                else
                {
                    this.xtbEuro_5.Focus();
                    this.xtbEuro_5.SelectAll();
                }
			}
        }

        /// <summary>
        /// Same as rbEUR_CheckedChanged for CHF, whose first denomination field is xtbCHF_10.
        /// </summary>
        private void rbCHF_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Checked)
            {
                this.groupBoxEUR.Visible = false;
                this.groupBoxCHF.Visible = true;
                this.groupBoxCHF.BringToFront();
                if (this.cbGesamtCHF.Checked)
                {
                    for (int i = 1; i <= 8; i++)
                    {
                        if (this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Text == "CHF")
                        {
                            this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Focus();
                            ((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).SelectAll();
                            break;
                        }
                    }
                }
                else
                {
                    this.xtbCHF_10.Focus();
                    this.xtbCHF_10.SelectAll();
                }
            }
        }

		private void pictureBox_Click(object sender, EventArgs e)
		{
			// Maps an image to its field by name, e.g. pictureBoxEuro_50 to xtbEuro_50. The lookup
			// runs in the image's own parent, so each image and its field must share a group box
			// and this naming pattern.
			string _ControlName = ((Control)sender).Name.Replace("pictureBox", "xtb");
            ((Control)sender).Parent.Controls[_ControlName].Focus();
			((XTextBox.XTextBox)((Control)sender).Parent.Controls[_ControlName]).SelectAll();
		}

		/// <summary>
		/// Switches EUR between counting denominations and typing the total directly. The checkbox
		/// sits inside groupBoxEUR, so it is skipped while every other control there is disabled or
		/// re-enabled.
		/// </summary>
		private void cbGesamtEUR_CheckedChanged(object sender, EventArgs e)
		{
			foreach (Control control in this.groupBoxEUR.Controls)
			{
                if (control == sender)
                {
                    // do nothing
	                }
				else
				{
                    // This disables labels and images as well as text boxes, so pictureBox_Click
                    // cannot be raised on them while direct-total mode is on.
                    control.Enabled = !((CheckBox)sender).Checked;
					// On ticking, the denomination fields are emptied. Later totals then cannot
					// mix old counts with the typed total.
					if (((CheckBox)sender).Checked && control is XTextBox.XTextBox)
					{
					    control.Text = string.Empty;
						((XTextBox.XTextBox)control).FormateXTextBox();
					}
                }
            }
			for (int i = 1; i <= 8; i++)
            {
                if (this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Text == "EUR")
                {
                    if (((CheckBox)sender).Checked)
                    {
                       	this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Enabled = true;
						this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Focus();
						((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).SelectAll();
                    }
                    else
                    {
                        // On unticking, the total is cleared rather than recalculated. This
                        // matches the denomination fields, which were emptied when the box was
                        // ticked.
                        this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Enabled = false;
		                this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Text = string.Empty;
						((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).FormateXTextBox();
                        this.xtbEuro_5.Focus();
                        this.xtbEuro_5.SelectAll();
                    }
                    break;
                }
			}
        }

        /// <summary>
        /// Same as cbGesamtEUR_CheckedChanged for the CHF panel and total row.
        /// </summary>
        private void cbGesamtCHF_CheckedChanged(object sender, EventArgs e)
        {
			foreach (Control control in this.groupBoxCHF.Controls)
			{
                if (control == sender)
                {
                    // do nothing
                }
				else
				{
                    control.Enabled = !((CheckBox)sender).Checked;
					if (((CheckBox)sender).Checked && control is XTextBox.XTextBox)
					{
					    control.Text = string.Empty;
						((XTextBox.XTextBox)control).FormateXTextBox();
					}
                }
            }
			for (int i = 1; i <= 8; i++)
            {
                if (this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Text == "CHF")
                {
                    if (((CheckBox)sender).Checked)
                    {
                       	this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Enabled = true;
						this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Focus();
						((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).SelectAll();
                    }
                    else
                    {
                        this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Enabled = false;
		                this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Text = string.Empty;
						((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).FormateXTextBox();
                        this.xtbCHF_10.Focus();
                        this.xtbCHF_10.SelectAll();
                    }
                    break;
                }
			}
		}

		/// <summary>
		/// Sums count times face value for one currency and writes it to the first total row
		/// labelled with that currency. Empty fields count as zero. Double.Parse uses the current
		/// culture and throws FormatException on text it cannot read. Example: 3 in xtbEuro_20 and
		/// 4 in xtbEuroCent_50 give 3*20 + 4/2 = 62.
		/// </summary>
		private void SummenBerechnen(string Waehrung)
		{
		    double gesamt = 0;

	        if (Waehrung == "EUR")
	        {
				if (this.xtbEuro_5.Text != string.Empty)		gesamt += Double.Parse(this.xtbEuro_5.Text)        * 5;
	            if (this.xtbEuro_10.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuro_10.Text)      	 * 10;
	            if (this.xtbEuro_20.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuro_20.Text)      	 * 20;
	            if (this.xtbEuro_50.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuro_50.Text)      	 * 50;
	            if (this.xtbEuro_100.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuro_100.Text)      	 * 100;
	            if (this.xtbEuro_200.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuro_200.Text)      	 * 200;
	            if (this.xtbEuro_500.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuro_500.Text)      	 * 500;
	            // Coin counts are divided by how many coins make one unit. For example, 7 two-cent
	            // coins give 7/50 = 0.14.
	            if (this.xtbEuroCent_1.Text != string.Empty)   	gesamt += Double.Parse(this.xtbEuroCent_1.Text)    	/ 100;
                if (this.xtbEuroCent_2.Text != string.Empty)    gesamt += Double.Parse(this.xtbEuroCent_2.Text)     / 50;
                if (this.xtbEuroCent_5.Text != string.Empty)    gesamt += Double.Parse(this.xtbEuroCent_5.Text)     / 20;
                if (this.xtbEuroCent_10.Text != string.Empty)   gesamt += Double.Parse(this.xtbEuroCent_10.Text)    / 10;
                if (this.xtbEuroCent_20.Text != string.Empty)   gesamt += Double.Parse(this.xtbEuroCent_20.Text)    / 5;
                if (this.xtbEuroCent_50.Text != string.Empty)   gesamt += Double.Parse(this.xtbEuroCent_50.Text)    / 2;
                if (this.xtbEuro_1.Text != string.Empty)    	gesamt += Double.Parse(this.xtbEuro_1.Text);
                if (this.xtbEuro_2.Text != string.Empty)    	gesamt += Double.Parse(this.xtbEuro_2.Text)       	 * 2;

	        }

	        if (Waehrung == "CHF")
	        {
				if (this.xtbCHF_10.Text != string.Empty)		gesamt += Double.Parse(this.xtbCHF_10.Text)        * 10;
	            if (this.xtbCHF_20.Text != string.Empty)   		gesamt += Double.Parse(this.xtbCHF_20.Text)      	 * 20;
	            if (this.xtbCHF_50.Text != string.Empty)   		gesamt += Double.Parse(this.xtbCHF_50.Text)      	 * 50;
	            if (this.xtbCHF_100.Text != string.Empty)   	gesamt += Double.Parse(this.xtbCHF_100.Text)      	 * 100;
	            if (this.xtbCHF_200.Text != string.Empty)   	gesamt += Double.Parse(this.xtbCHF_200.Text)      	 * 200;
	            if (this.xtbCHF_1000.Text != string.Empty)   	gesamt += Double.Parse(this.xtbCHF_1000.Text)      	 * 1000;
	            // Rp_5 means 5 hundredths, so divide by 20; halb counts as 0.50, so divide by 2.
	            // Example: 3 halb and 4 Rp_5 give 1.5 + 0.2 = 1.7.
	            if (this.xtbCHF_Rp_5.Text != string.Empty)   	gesamt += Double.Parse(this.xtbCHF_Rp_5.Text)    	/ 20;
                if (this.xtbCHF_Rp_10.Text != string.Empty)    	gesamt += Double.Parse(this.xtbCHF_Rp_10.Text)     / 10;
                if (this.xtbCHF_Rp_20.Text != string.Empty)    	gesamt += Double.Parse(this.xtbCHF_Rp_20.Text)     / 5;
                if (this.xtbCHF_halb.Text != string.Empty)   	gesamt += Double.Parse(this.xtbCHF_halb.Text)    	/ 2;
                if (this.xtbCHF_1.Text != string.Empty)    		gesamt += Double.Parse(this.xtbCHF_1.Text);
                if (this.xtbCHF_2.Text != string.Empty)    		gesamt += Double.Parse(this.xtbCHF_2.Text)       	 * 2;
                if (this.xtbCHF_5.Text != string.Empty)    		gesamt += Double.Parse(this.xtbCHF_5.Text)       	 * 5;
            }

	        // If no row carries this currency's label, the total is computed but not shown.
	        for (int i = 1; i <= 8; i++)
	        {
	            if (this.groupBoxWaehrungen.Controls["lblGesamt_" + i].Text == Waehrung)
	            {
	                // Rounding to two places removes binary fractions left by the divisions, e.g.
	                // 0.1 + 0.2. Math.Round defaults to rounding halves to even. ToString uses the
	                // current culture's decimal separator.
	                this.groupBoxWaehrungen.Controls["xtbGesamt_" + i].Text = Math.Round(gesamt,2).ToString();
                    ((XTextBox.XTextBox)this.groupBoxWaehrungen.Controls["xtbGesamt_" + i]).FormateXTextBox();
                    break;
	            }
	        }

            return;
		}

		/// <summary>
		/// Enter in a wired control confirms the dialog through the same handler as the OK button.
		/// Handled stops the key from being processed further.
		/// </summary>
		private void control_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyValue != (char)Keys.Return)
			{
                return;
			}
			e.Handled = true;
			this.btnOK_Click(sender, new EventArgs());
		}

		/// <summary>
		/// Leave of the old box fires before Enter of the new one, so xtb here still holds the
		/// previous box until it is replaced.
		/// </summary>
		private void textBox_Enter(object sender, EventArgs e)
		{
			if (this.xtb == null)
			{
                this.xtb = (XTextBox.XTextBox)sender;
            }
			else
			{
				if (!((XTextBox.XTextBox)sender == this.xtb))
				{
				    this.xtb.FormateXTextBox();
				    this.xtb = (XTextBox.XTextBox)sender;               
				}
			}
            // Text is selected on entry only when focus came by keyboard, with no mouse button
            // held, and not from the keypad. Mouse entry leaves selection to textBox_MouseUp.
            if (Control.MouseButtons == 0 && !bSendKeys)
            {
                ((TextBox)sender).SelectAll();
                bAlreadyFocused = true;
            }
        }

		private void textBox_Leave(object sender, EventArgs e)
		{
		    // Totals are recalculated only when leaving a field inside the EUR or CHF panel. This
		    // also happens when a keypad button takes focus, so each keypad press refreshes the
		    // total.
		    if (((Control)sender).Parent == this.groupBoxEUR) SummenBerechnen("EUR");
            if (((Control)sender).Parent == this.groupBoxCHF) SummenBerechnen("CHF");
			// xtb is still the box being left because the next box's Enter has not yet run. Its
			// caret is saved for the keypad.
			this.iSelectionStart = this.xtb.SelectionStart;
			this.iSelectionLength = this.xtb.SelectionLength;
            this.bAlreadyFocused = false;
		}

        private void textBox_MouseUp(object sender, MouseEventArgs e)
        {
			// The first click after entering selects everything. Later clicks in the same visit
			// place the caret, and a drag selection (length above zero) is kept.
			if (!this.bAlreadyFocused && ((TextBox)sender).SelectionLength == 0)
			{
			    ((TextBox)sender).SelectAll();
                this.bAlreadyFocused = true;
			}
        }

        private void textBox_KeyUp(object sender, KeyEventArgs e)
        {
            // Paging keys reselect the whole text of the box.
            if (e.KeyValue == (char)Keys.PageUp || e.KeyValue == (char)Keys.PageDown)
            {
                ((TextBox)sender).SelectAll();
            }
        }

        /// <summary>
        /// Keypad handler. "C" clears the target box directly. Any other key refocuses the box,
        /// restores the caret from textBox_Leave and sends the button text as keystrokes, or
        /// Backspace for "&lt;-". Since only the caret start is restored and the selection length
        /// is zero, digits are inserted rather than replacing text.
        /// </summary>
        private void btn_Click(object sender, EventArgs e)
		{
            // The flag is set before Focus so that textBox_Enter, raised by refocusing, does not
            // select all.
            this.bSendKeys = true;
            this.btn = (Button)sender;
			if (this.btn.Text == "C")
			{
				this.xtb.Text = string.Empty;
                this.xtb.Focus();
			}
			else
			{
                this.xtb.Focus();
                this.xtb.SelectionStart = this.iSelectionStart;
                if (this.btn.Text == "<-")
                {
                    SendKeys.Send("{BACKSPACE}");
                }
                else
                {
                    // SendKeys delivers the keystrokes to the focused control, which is why xtb
                    // gets focus first.
                    SendKeys.Send(this.btn.Text);
                }
                this.bSendKeys = false;
            }
		}

		/// <summary>
		/// Closes the dialog without touching bOK. Callers reading bOK see it as the constructor
		/// set it unless other code changed it.
		/// </summary>
		private void btnAbbrechen_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
