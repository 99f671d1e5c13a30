/*
 * A modal keypad dialog where a cashier enters a numeric code, which is matched against the rows
 * of a DataTable passed in by the caller. Digit buttons type into a masked text box at the caret
 * that was saved when the box lost focus, and Enter on any control runs the same check as the
 * print button. On a match, the dialog stores the row's column 0 in sBedKurz and the checkbox
 * state in bArtikeldetails. It may first run the counted-cash dialog, depending on static settings
 * of formKAPRBASQL. An empty sBedKurz after closing means no operator was accepted.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Pervasive.Data.SqlClient;

namespace KAPRBASQL
{
    public class formKAPRBASQLcode : Form
    {
        /// <summary>
        /// Stays empty on cancel, on a refused cash entry, or if the cash was already entered
        /// today. It is only filled by a matching code.
        /// </summary>
        public string sBedKurz;
        /// <summary>
        /// Written only on a match; otherwise it keeps the default false, whatever the checkbox
        /// shows.
        /// </summary>
        public bool bArtikeldetails;
        /// <summary>
        /// Held by reference, so rows are read when the button is pressed; each row needs at least
        /// four columns.
        /// </summary>
        private DataTable tblBediener;
        private Button btn;
        /// <summary>
        /// Starts at 0, so the first keypad digit goes to the front until tbCode has been left
        /// once.
        /// </summary>
        private int iSelectionStart;
        private int iSelectionLength;
        private UltraLabel ultraLabel3;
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
        private Button btnDrucken;
        private Button btnAbbrechen;
        private TextBox tbCode;
        private UltraLabel ulblFalscherCode;
        private UltraCheckEditor ucbArtikeldetails;
        private UltraGroupBox uGroupBox1;
        private IContainer components = null;


        public formKAPRBASQLcode(DataTable tbl)
        {
            InitializeComponent();
            sBedKurz = string.Empty;
            tblBediener = tbl;
            // The checkbox starts from the shared default, and the cashier's choice is copied to
            // bArtikeldetails only on a matching code.
            ucbArtikeldetails.Checked = formKAPRBASQL.bBA_Artikeldetails;
        }

        private void control_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter on any control acts as the print button; Handled stops the focused button from
            // also clicking itself.
            if (e.KeyValue == (int)Keys.Enter) 
            {
                e.Handled = true;
                btnDrucken_Click(sender, new EventArgs());
            }
        }

        private void tbCode_Leave(object sender, EventArgs e)
        {
            // Saved because clicking a keypad button moves focus away and the caret position would
            // otherwise be lost.
            iSelectionStart = tbCode.SelectionStart;
            iSelectionLength = tbCode.SelectionLength;
        }

        private void btn_Click(object sender, EventArgs e)
        {
            btn = (Button)sender;
            // C clears the whole code rather than one character.
            if (btn.Text == "C")
            {
                tbCode.Text = string.Empty;
                tbCode.Focus();
            }
            else
            {
                // Focus must return to tbCode before SendKeys, or the digit goes to the clicked
                // button; SelectionStart is restored from the value saved in tbCode_Leave so the
                // digit lands where the cursor was.
                tbCode.Focus();
                tbCode.SelectionStart = iSelectionStart;
                // Example: after typing 1, the caret is at 1; clicking 2 saves 1 on Leave,
                // restores it, and the text becomes "12". MaxLength 20 still limits the input.
                SendKeys.Send(btn.Text);
            }
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Looks up the typed code in tblBediener; column 2 or column 3 may match, and the first
        /// matching row wins, its column 0 going into sBedKurz. After any exit sBedKurz is either
        /// that value or empty, and the caller reads it once the dialog closes. An empty code only
        /// refocuses the box.
        /// </summary>
        private void btnDrucken_Click(object sender, EventArgs e)
        {
            if (tbCode.Text == string.Empty)
                tbCode.Focus();
            else
            {
                foreach (DataRow row in tblBediener.Rows)
                {
                    // Comparison is by string, so "0123" does not match a stored 123. A DBNull
                    // cell becomes an empty string and can never match, because the text is not
                    // empty here.
                    if (row.ItemArray[2].ToString() == tbCode.Text || row.ItemArray[3].ToString() == tbCode.Text)
                    {
                        sBedKurz = row.ItemArray[0].ToString();
                        bArtikeldetails = ucbArtikeldetails.Checked;

                        //----- Pruefung, ob auf den Kassenbestand bei Tagesabschluss (oder mit anderer Taste) ein Istbestand eingegeben wurde
                        // und Pruefung, ob der eben eingegebene Istbestand der erste des Tages ist
                        if (formKAPRBASQL.bBA_Istbestand && (formKAPRBASQL.bBA_Istbestand_1x && formKAPRBASQL.help.BedienerIsteingabeErfolgt(sBedKurz)))
                        {
                            // Clearing sBedKurz before closing means no report is printed when the
                            // counted cash was already entered today.
                            sBedKurz = string.Empty;
                            formKAPRBASQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Artikel, @"Der Kassen-Istbestand wurde heute bereits eingegeben!", MessageBoxButtons.OK);
                            Close();
                            return;
                        }
                //-----------------------------------
                      
                        if (formKAPRBASQL.bBA_Istbestand)
                        {
                            //----- Abfrage des Istbestands beim Tagesabchluss (oder mit anderer Taste)
                            formKAPRBASQListeingabe frmB = new formKAPRBASQListeingabe(Convert.ToInt32(sBedKurz));
                            // ShowDialog blocks until the cash entry closes. Convert.ToInt32
                            // requires column 0 to hold an integer string whenever bBA_Istbestand
                            // is set.
                            frmB.ShowDialog();

                            // If the entry is refused, sBedKurz is cleared. The once-per-day flag
                            // is set only after a confirmed entry, so a cancelled count can be
                            // repeated.
                            if (frmB.bOK)
                            {
                                //----- Wird der Istbetrag bei jedem Tagesabschluss (oder mit anderer Taste) abgefragt oder nur einmal pro Tag?
                                if (formKAPRBASQL.bBA_Istbestand_1x)
                                    formKAPRBASQL.help.BedienerIsteingabeSetToTrue(sBedKurz);
                            }
                            else
                                sBedKurz = string.Empty;
                            //-----
                        }

                        Close();
                        return;
                    }
                }

                // Reached only when no row matched.
                ulblFalscherCode.Visible = true;
                // DoEvents repaints the label before Sleep blocks the UI thread; without it the
                // 300 ms warning would never be drawn.
                Application.DoEvents();
                System.Threading.Thread.Sleep(300);
                ulblFalscherCode.Visible = false;
                Application.DoEvents();
                // Clearing the text makes the next attempt start empty instead of appending to the
                // wrong code.
                tbCode.Text = string.Empty;
                tbCode.Focus();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// All digit buttons and C share btn_Click, which acts on the button Text, so those texts
        /// must stay "0" to "9" and "C". Each control's KeyDown goes to control_KeyDown. Equal
        /// minimum and maximum sizes fix the dialog size.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            ultraLabel3 = new UltraLabel();
            btn7 = new Button();
            btn8 = new Button();
            btn9 = new Button();
            btn6 = new Button();
            btn5 = new Button();
            btn4 = new Button();
            btn3 = new Button();
            btn2 = new Button();
            btn1 = new Button();
            btn0 = new Button();
            btnC = new Button();
            btnDrucken = new Button();
            btnAbbrechen = new Button();
            tbCode = new TextBox();
            ulblFalscherCode = new UltraLabel();
            ucbArtikeldetails = new UltraCheckEditor();
            uGroupBox1 = new UltraGroupBox();
            ((ISupportInitialize)ucbArtikeldetails).BeginInit();
            ((ISupportInitialize)uGroupBox1).BeginInit();
            uGroupBox1.SuspendLayout();
            SuspendLayout();
            // 
            // ultraLabel3
            // 
            appearance1.BackColor = Color.Transparent;
            appearance1.ForeColor = Color.FromArgb(53, 79, 112);
            ultraLabel3.Appearance = appearance1;
            ultraLabel3.Font = new Font("Microsoft Sans Serif", 14.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            ultraLabel3.Location = new Point(80, 33);
            ultraLabel3.Name = "ultraLabel3";
            ultraLabel3.Size = new Size(64, 23);
            ultraLabel3.TabIndex = 0;
            ultraLabel3.Text = "Code";
            // 
            // btn7
            // 
            btn7.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn7.Location = new Point(150, 72);
            btn7.Name = "btn7";
            btn7.Size = new Size(60, 60);
            btn7.TabIndex = 2;
            btn7.Text = "7";
            btn7.UseVisualStyleBackColor = true;
            btn7.Click += new EventHandler(btn_Click);
            btn7.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn8
            // 
            btn8.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn8.Location = new Point(216, 72);
            btn8.Name = "btn8";
            btn8.Size = new Size(60, 60);
            btn8.TabIndex = 3;
            btn8.Text = "8";
            btn8.UseVisualStyleBackColor = true;
            btn8.Click += new EventHandler(btn_Click);
            btn8.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn9
            // 
            btn9.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn9.Location = new Point(282, 72);
            btn9.Name = "btn9";
            btn9.Size = new Size(60, 60);
            btn9.TabIndex = 4;
            btn9.Text = "9";
            btn9.UseVisualStyleBackColor = true;
            btn9.Click += new EventHandler(btn_Click);
            btn9.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn6
            // 
            btn6.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn6.Location = new Point(282, 138);
            btn6.Name = "btn6";
            btn6.Size = new Size(60, 60);
            btn6.TabIndex = 7;
            btn6.Text = "6";
            btn6.UseVisualStyleBackColor = true;
            btn6.Click += new EventHandler(btn_Click);
            btn6.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn5
            // 
            btn5.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn5.Location = new Point(216, 138);
            btn5.Name = "btn5";
            btn5.Size = new Size(60, 60);
            btn5.TabIndex = 6;
            btn5.Text = "5";
            btn5.UseVisualStyleBackColor = true;
            btn5.Click += new EventHandler(btn_Click);
            btn5.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn4
            // 
            btn4.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn4.Location = new Point(150, 138);
            btn4.Name = "btn4";
            btn4.Size = new Size(60, 60);
            btn4.TabIndex = 5;
            btn4.Text = "4";
            btn4.UseVisualStyleBackColor = true;
            btn4.Click += new EventHandler(btn_Click);
            btn4.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn3
            // 
            btn3.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn3.Location = new Point(282, 204);
            btn3.Name = "btn3";
            btn3.Size = new Size(60, 60);
            btn3.TabIndex = 10;
            btn3.Text = "3";
            btn3.UseVisualStyleBackColor = true;
            btn3.Click += new EventHandler(btn_Click);
            btn3.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn2
            // 
            btn2.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn2.Location = new Point(216, 204);
            btn2.Name = "btn2";
            btn2.Size = new Size(60, 60);
            btn2.TabIndex = 9;
            btn2.Text = "2";
            btn2.UseVisualStyleBackColor = true;
            btn2.Click += new EventHandler(btn_Click);
            btn2.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn1
            // 
            btn1.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn1.Location = new Point(150, 204);
            btn1.Name = "btn1";
            btn1.Size = new Size(60, 60);
            btn1.TabIndex = 8;
            btn1.Text = "1";
            btn1.UseVisualStyleBackColor = true;
            btn1.Click += new EventHandler(btn_Click);
            btn1.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btn0
            // 
            btn0.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btn0.Location = new Point(216, 270);
            btn0.Name = "btn0";
            btn0.Size = new Size(60, 60);
            btn0.TabIndex = 11;
            btn0.Text = "0";
            btn0.UseVisualStyleBackColor = true;
            btn0.Click += new EventHandler(btn_Click);
            btn0.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btnC
            // 
            btnC.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnC.Location = new Point(282, 270);
            btnC.Name = "btnC";
            btnC.Size = new Size(60, 60);
            btnC.TabIndex = 12;
            btnC.Text = "C";
            btnC.UseVisualStyleBackColor = true;
            btnC.Click += new EventHandler(btn_Click);
            btnC.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btnDrucken
            // 
            btnDrucken.Font = new Font("Microsoft Sans Serif", 14.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnDrucken.Location = new Point(216, 385);
            btnDrucken.Name = "btnDrucken";
            btnDrucken.Size = new Size(126, 53);
            btnDrucken.TabIndex = 14;
            btnDrucken.Text = "Drucken";
            btnDrucken.UseVisualStyleBackColor = true;
            btnDrucken.Click += new EventHandler(btnDrucken_Click);
            btnDrucken.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // btnAbbrechen
            // 
            btnAbbrechen.Font = new Font("Microsoft Sans Serif", 14.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnAbbrechen.Location = new Point(80, 385);
            btnAbbrechen.Name = "btnAbbrechen";
            btnAbbrechen.Size = new Size(126, 53);
            btnAbbrechen.TabIndex = 13;
            btnAbbrechen.Text = "Abbrechen";
            btnAbbrechen.UseVisualStyleBackColor = true;
            btnAbbrechen.Click += new EventHandler(btnAbbrechen_Click);
            btnAbbrechen.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // tbCode
            // 
            tbCode.Font = new Font("Microsoft Sans Serif", 14.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            tbCode.Location = new Point(150, 30);
            tbCode.MaxLength = 20;
            tbCode.Name = "tbCode";
            tbCode.PasswordChar = '*';
            tbCode.Size = new Size(192, 29);
            tbCode.TabIndex = 1;
            tbCode.KeyDown += new KeyEventHandler(control_KeyDown);
            tbCode.Leave += new EventHandler(tbCode_Leave);
            // 
            // ulblFalscherCode
            // 
            appearance2.BackColor = Color.Transparent;
            appearance2.ForeColor = Color.Red;
            ulblFalscherCode.Appearance = appearance2;
            ulblFalscherCode.Font = new Font("Microsoft Sans Serif", 12f, FontStyle.Bold, GraphicsUnit.Point, 0);
            ulblFalscherCode.Location = new Point(150, 7);
            ulblFalscherCode.Name = "ulblFalscherCode";
            ulblFalscherCode.Size = new Size(192, 23);
            ulblFalscherCode.TabIndex = 15;
            ulblFalscherCode.Text = "Falscher Code!";
            ulblFalscherCode.Visible = false;
            // 
            // ucbArtikeldetails
            // 
            appearance3.BackColor = Color.Transparent;
            appearance3.BackColor2 = Color.Transparent;
            appearance3.BorderColor = Color.Transparent;
            appearance3.BorderColor2 = Color.Transparent;
            appearance3.FontData.BoldAsString = "True";
            appearance3.FontData.SizeInPoints = 10f;
            appearance3.ForeColor = Color.FromArgb(53, 79, 112);
            ucbArtikeldetails.Appearance = appearance3;
            ucbArtikeldetails.BackColor = Color.Transparent;
            ucbArtikeldetails.BackColorInternal = Color.Transparent;
            ucbArtikeldetails.GlyphInfo = UIElementDrawParams.Office2010CheckBoxGlyphInfo;
            ucbArtikeldetails.Location = new Point(80, 346);
            ucbArtikeldetails.Name = "ucbArtikeldetails";
            ucbArtikeldetails.Size = new Size(262, 20);
            ucbArtikeldetails.TabIndex = 16;
            ucbArtikeldetails.Text = "Ausdruck mit Artikeldetailsummen";
            ucbArtikeldetails.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // uGroupBox1
            // 
            uGroupBox1.Controls.Add(ultraLabel3);
            uGroupBox1.Controls.Add(ucbArtikeldetails);
            uGroupBox1.Controls.Add(btn7);
            uGroupBox1.Controls.Add(tbCode);
            uGroupBox1.Controls.Add(btn8);
            uGroupBox1.Controls.Add(ulblFalscherCode);
            uGroupBox1.Controls.Add(btn9);
            uGroupBox1.Controls.Add(btnAbbrechen);
            uGroupBox1.Controls.Add(btn4);
            uGroupBox1.Controls.Add(btnDrucken);
            uGroupBox1.Controls.Add(btn5);
            uGroupBox1.Controls.Add(btn0);
            uGroupBox1.Controls.Add(btn6);
            uGroupBox1.Controls.Add(btnC);
            uGroupBox1.Controls.Add(btn1);
            uGroupBox1.Controls.Add(btn3);
            uGroupBox1.Controls.Add(btn2);
            uGroupBox1.Location = new Point(12, 12);
            uGroupBox1.Name = "uGroupBox1";
            uGroupBox1.Size = new Size(423, 472);
            uGroupBox1.TabIndex = 17;
            uGroupBox1.ViewStyle = GroupBoxViewStyle.Office2003;
            uGroupBox1.KeyDown += new KeyEventHandler(control_KeyDown);
            // 
            // formKAPRBASQLcode
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(231, 235, 239);
            ClientSize = new Size(447, 496);
            ControlBox = false;
            Controls.Add(uGroupBox1);
            ForeColor = Color.FromArgb(53, 79, 112);
            MaximizeBox = false;
            MaximumSize = new Size(463, 534);
            MinimizeBox = false;
            MinimumSize = new Size(463, 534);
            Name = "formKAPRBASQLcode";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Code eingeben";
            KeyDown += new KeyEventHandler(control_KeyDown);
            ((ISupportInitialize)ucbArtikeldetails).EndInit();
            ((ISupportInitialize)uGroupBox1).EndInit();
            uGroupBox1.ResumeLayout(false);
            uGroupBox1.PerformLayout();
            ResumeLayout(false);
        }
    }
}
