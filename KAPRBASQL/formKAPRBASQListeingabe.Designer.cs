namespace KAPRBASQL
{
    partial class formKAPRBASQListeingabe
    {
        private void InitializeComponent()
        {
            this.uGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.rbEUR = new System.Windows.Forms.RadioButton();
            this.rbCHF = new System.Windows.Forms.RadioButton();
            this.groupBoxEUR = new System.Windows.Forms.GroupBox();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel17 = new Infragistics.Win.Misc.UltraLabel();
            this.pictureBoxEuro_500 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_500 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_500 = new XTextBox.XTextBox();
            this.pictureBoxEuro_200 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_200 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_200 = new XTextBox.XTextBox();
            this.pictureBoxEuro_100 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_100 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_100 = new XTextBox.XTextBox();
            this.pictureBoxEuro_50 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_50 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_50 = new XTextBox.XTextBox();
            this.pictureBoxEuro_20 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_20 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_20 = new XTextBox.XTextBox();
            this.pictureBoxEuro_10 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_10 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_10 = new XTextBox.XTextBox();
            this.pictureBoxEuro_5 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_5 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_5 = new XTextBox.XTextBox();
            this.pictureBoxEuro_2 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_2 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_2 = new XTextBox.XTextBox();
            this.pictureBoxEuro_1 = new System.Windows.Forms.PictureBox();
            this.ulblEuro_1 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuro_1 = new XTextBox.XTextBox();
            this.pictureBoxEuroCent_50 = new System.Windows.Forms.PictureBox();
            this.ulblEuroCent_50 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuroCent_50 = new XTextBox.XTextBox();
            this.pictureBoxEuroCent_20 = new System.Windows.Forms.PictureBox();
            this.ulblEuroCent_20 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuroCent_20 = new XTextBox.XTextBox();
            this.pictureBoxEuroCent_10 = new System.Windows.Forms.PictureBox();
            this.ulblEuroCent_10 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuroCent_10 = new XTextBox.XTextBox();
            this.pictureBoxEuroCent_5 = new System.Windows.Forms.PictureBox();
            this.ulblEuroCent_5 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuroCent_5 = new XTextBox.XTextBox();
            this.pictureBoxEuroCent_2 = new System.Windows.Forms.PictureBox();
            this.ulblEuroCent_2 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuroCent_2 = new XTextBox.XTextBox();
            this.pictureBoxEuroCent_1 = new System.Windows.Forms.PictureBox();
            this.ulblEuroCent_1 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbEuroCent_1 = new XTextBox.XTextBox();
            this.cbGesamtEUR = new System.Windows.Forms.CheckBox();
            this.groupBoxCHF = new System.Windows.Forms.GroupBox();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel34 = new Infragistics.Win.Misc.UltraLabel();
            this.pictureBoxCHF_1000 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_1000 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_1000 = new XTextBox.XTextBox();
            this.pictureBoxCHF_200 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_200 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_200 = new XTextBox.XTextBox();
            this.pictureBoxCHF_100 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_100 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_100 = new XTextBox.XTextBox();
            this.pictureBoxCHF_50 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_50 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_50 = new XTextBox.XTextBox();
            this.pictureBoxCHF_20 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_20 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_20 = new XTextBox.XTextBox();
            this.pictureBoxCHF_10 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_10 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_10 = new XTextBox.XTextBox();
            this.pictureBoxCHF_5 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_5 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_5 = new XTextBox.XTextBox();
            this.pictureBoxCHF_2 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_2 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_2 = new XTextBox.XTextBox();
            this.pictureBoxCHF_1 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_1 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_1 = new XTextBox.XTextBox();
            this.pictureBoxCHF_halb = new System.Windows.Forms.PictureBox();
            this.ulblCHF_halb = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_halb = new XTextBox.XTextBox();
            this.pictureBoxCHF_Rp_20 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_Rp_20 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_Rp_20 = new XTextBox.XTextBox();
            this.pictureBoxCHF_Rp_10 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_Rp_10 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_Rp_10 = new XTextBox.XTextBox();
            this.pictureBoxCHF_Rp_5 = new System.Windows.Forms.PictureBox();
            this.ulblCHF_Rp_5 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCHF_Rp_5 = new XTextBox.XTextBox();
            this.cbGesamtCHF = new System.Windows.Forms.CheckBox();
            this.groupBoxWaehrungen = new System.Windows.Forms.GroupBox();
            this.ultraLabel19 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel28 = new Infragistics.Win.Misc.UltraLabel();
            this.lblGesamt_1 = new System.Windows.Forms.Label();
            this.xtbGesamt_1 = new XTextBox.XTextBox();
            this.lblGesamt_2 = new System.Windows.Forms.Label();
            this.xtbGesamt_2 = new XTextBox.XTextBox();
            this.lblGesamt_3 = new System.Windows.Forms.Label();
            this.xtbGesamt_3 = new XTextBox.XTextBox();
            this.lblGesamt_4 = new System.Windows.Forms.Label();
            this.xtbGesamt_4 = new XTextBox.XTextBox();
            this.lblGesamt_5 = new System.Windows.Forms.Label();
            this.xtbGesamt_5 = new XTextBox.XTextBox();
            this.lblGesamt_6 = new System.Windows.Forms.Label();
            this.xtbGesamt_6 = new XTextBox.XTextBox();
            this.lblGesamt_7 = new System.Windows.Forms.Label();
            this.xtbGesamt_7 = new XTextBox.XTextBox();
            this.lblGesamt_8 = new System.Windows.Forms.Label();
            this.xtbGesamt_8 = new XTextBox.XTextBox();
            this.btn7 = new System.Windows.Forms.Button();
            this.btn8 = new System.Windows.Forms.Button();
            this.btn9 = new System.Windows.Forms.Button();
            this.btn4 = new System.Windows.Forms.Button();
            this.btn5 = new System.Windows.Forms.Button();
            this.btn6 = new System.Windows.Forms.Button();
            this.btn1 = new System.Windows.Forms.Button();
            this.btn2 = new System.Windows.Forms.Button();
            this.btn3 = new System.Windows.Forms.Button();
            this.btn0 = new System.Windows.Forms.Button();
            this.btnDecSep = new System.Windows.Forms.Button();
            this.btnBack = new System.Windows.Forms.Button();
            this.btnC = new System.Windows.Forms.Button();
            this.btnAbbrechen = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).BeginInit();
            this.uGroupBox1.SuspendLayout();
            this.groupBoxEUR.SuspendLayout();
            this.groupBoxCHF.SuspendLayout();
            this.groupBoxWaehrungen.SuspendLayout();
            this.SuspendLayout();
            // 
            // uGroupBox1
            // 
            this.uGroupBox1.Controls.Add(this.rbEUR);
            this.uGroupBox1.Controls.Add(this.rbCHF);
            this.uGroupBox1.Controls.Add(this.groupBoxEUR);
            this.uGroupBox1.Controls.Add(this.groupBoxCHF);
            this.uGroupBox1.Controls.Add(this.groupBoxWaehrungen);
            this.uGroupBox1.Controls.Add(this.btn7);
            this.uGroupBox1.Controls.Add(this.btn8);
            this.uGroupBox1.Controls.Add(this.btn9);
            this.uGroupBox1.Controls.Add(this.btn4);
            this.uGroupBox1.Controls.Add(this.btn5);
            this.uGroupBox1.Controls.Add(this.btn6);
            this.uGroupBox1.Controls.Add(this.btn1);
            this.uGroupBox1.Controls.Add(this.btn2);
            this.uGroupBox1.Controls.Add(this.btn3);
            this.uGroupBox1.Controls.Add(this.btn0);
            this.uGroupBox1.Controls.Add(this.btnDecSep);
            this.uGroupBox1.Controls.Add(this.btnBack);
            this.uGroupBox1.Controls.Add(this.btnC);
            this.uGroupBox1.Controls.Add(this.btnAbbrechen);
            this.uGroupBox1.Controls.Add(this.btnOK);
            this.uGroupBox1.Location = new System.Drawing.Point(12, 12);
            this.uGroupBox1.Name = "uGroupBox1";
            this.uGroupBox1.Size = new System.Drawing.Size(735, 500);
            this.uGroupBox1.TabIndex = 0;
            this.uGroupBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // rbEUR
            // 
            this.rbEUR.Location = new System.Drawing.Point(15, 15);
            this.rbEUR.Name = "rbEUR";
            this.rbEUR.Size = new System.Drawing.Size(70, 24);
            this.rbEUR.TabIndex = 0;
            this.rbEUR.Text = "EUR";
            this.rbEUR.Visible = false;
            this.rbEUR.CheckedChanged += new System.EventHandler(this.rbEUR_CheckedChanged);
            // 
            // rbCHF
            // 
            this.rbCHF.Location = new System.Drawing.Point(90, 15);
            this.rbCHF.Name = "rbCHF";
            this.rbCHF.Size = new System.Drawing.Size(70, 24);
            this.rbCHF.TabIndex = 1;
            this.rbCHF.Text = "CHF";
            this.rbCHF.Visible = false;
            this.rbCHF.CheckedChanged += new System.EventHandler(this.rbCHF_CheckedChanged);
            // 
            // groupBoxEUR
            // 
            this.groupBoxEUR.Controls.Add(this.ultraLabel1);
            this.groupBoxEUR.Controls.Add(this.ultraLabel17);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_500);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_500);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_500);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_200);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_200);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_200);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_100);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_100);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_100);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_50);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_50);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_50);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_20);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_20);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_20);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_10);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_10);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_10);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_5);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_5);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_5);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_2);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_2);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_2);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuro_1);
            this.groupBoxEUR.Controls.Add(this.ulblEuro_1);
            this.groupBoxEUR.Controls.Add(this.xtbEuro_1);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuroCent_50);
            this.groupBoxEUR.Controls.Add(this.ulblEuroCent_50);
            this.groupBoxEUR.Controls.Add(this.xtbEuroCent_50);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuroCent_20);
            this.groupBoxEUR.Controls.Add(this.ulblEuroCent_20);
            this.groupBoxEUR.Controls.Add(this.xtbEuroCent_20);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuroCent_10);
            this.groupBoxEUR.Controls.Add(this.ulblEuroCent_10);
            this.groupBoxEUR.Controls.Add(this.xtbEuroCent_10);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuroCent_5);
            this.groupBoxEUR.Controls.Add(this.ulblEuroCent_5);
            this.groupBoxEUR.Controls.Add(this.xtbEuroCent_5);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuroCent_2);
            this.groupBoxEUR.Controls.Add(this.ulblEuroCent_2);
            this.groupBoxEUR.Controls.Add(this.xtbEuroCent_2);
            this.groupBoxEUR.Controls.Add(this.pictureBoxEuroCent_1);
            this.groupBoxEUR.Controls.Add(this.ulblEuroCent_1);
            this.groupBoxEUR.Controls.Add(this.xtbEuroCent_1);
            this.groupBoxEUR.Controls.Add(this.cbGesamtEUR);
            this.groupBoxEUR.Location = new System.Drawing.Point(15, 45);
            this.groupBoxEUR.Name = "groupBoxEUR";
            this.groupBoxEUR.Size = new System.Drawing.Size(330, 445);
            this.groupBoxEUR.TabIndex = 2;
            this.groupBoxEUR.Text = "EUR";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(45, 15);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(80, 18);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Stückelung";
            // 
            // ultraLabel17
            // 
            this.ultraLabel17.Location = new System.Drawing.Point(130, 15);
            this.ultraLabel17.Name = "ultraLabel17";
            this.ultraLabel17.Size = new System.Drawing.Size(80, 18);
            this.ultraLabel17.TabIndex = 1;
            this.ultraLabel17.Text = "Anzahl";
            // 
            // pictureBoxEuro_500
            // 
            this.pictureBoxEuro_500.Location = new System.Drawing.Point(10, 36);
            this.pictureBoxEuro_500.Name = "pictureBoxEuro_500";
            this.pictureBoxEuro_500.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_500.TabIndex = 2;
            this.pictureBoxEuro_500.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_500.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_500
            // 
            this.ulblEuro_500.Location = new System.Drawing.Point(45, 38);
            this.ulblEuro_500.Name = "ulblEuro_500";
            this.ulblEuro_500.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_500.TabIndex = 3;
            this.ulblEuro_500.Text = "500 EUR";
            // 
            // xtbEuro_500
            // 
            this.xtbEuro_500.Location = new System.Drawing.Point(130, 36);
            this.xtbEuro_500.Name = "xtbEuro_500";
            this.xtbEuro_500.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_500.TabIndex = 4;
            this.xtbEuro_500.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_500.DigitsPredecimal = 5;
            this.xtbEuro_500.DigitsDecimal = 0;
            this.xtbEuro_500.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_500.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_500.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_500.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_500.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_200
            // 
            this.pictureBoxEuro_200.Location = new System.Drawing.Point(10, 61);
            this.pictureBoxEuro_200.Name = "pictureBoxEuro_200";
            this.pictureBoxEuro_200.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_200.TabIndex = 5;
            this.pictureBoxEuro_200.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_200.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_200
            // 
            this.ulblEuro_200.Location = new System.Drawing.Point(45, 63);
            this.ulblEuro_200.Name = "ulblEuro_200";
            this.ulblEuro_200.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_200.TabIndex = 6;
            this.ulblEuro_200.Text = "200 EUR";
            // 
            // xtbEuro_200
            // 
            this.xtbEuro_200.Location = new System.Drawing.Point(130, 61);
            this.xtbEuro_200.Name = "xtbEuro_200";
            this.xtbEuro_200.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_200.TabIndex = 7;
            this.xtbEuro_200.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_200.DigitsPredecimal = 5;
            this.xtbEuro_200.DigitsDecimal = 0;
            this.xtbEuro_200.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_200.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_200.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_200.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_200.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_100
            // 
            this.pictureBoxEuro_100.Location = new System.Drawing.Point(10, 86);
            this.pictureBoxEuro_100.Name = "pictureBoxEuro_100";
            this.pictureBoxEuro_100.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_100.TabIndex = 8;
            this.pictureBoxEuro_100.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_100.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_100
            // 
            this.ulblEuro_100.Location = new System.Drawing.Point(45, 88);
            this.ulblEuro_100.Name = "ulblEuro_100";
            this.ulblEuro_100.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_100.TabIndex = 9;
            this.ulblEuro_100.Text = "100 EUR";
            // 
            // xtbEuro_100
            // 
            this.xtbEuro_100.Location = new System.Drawing.Point(130, 86);
            this.xtbEuro_100.Name = "xtbEuro_100";
            this.xtbEuro_100.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_100.TabIndex = 10;
            this.xtbEuro_100.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_100.DigitsPredecimal = 5;
            this.xtbEuro_100.DigitsDecimal = 0;
            this.xtbEuro_100.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_100.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_100.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_100.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_100.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_50
            // 
            this.pictureBoxEuro_50.Location = new System.Drawing.Point(10, 111);
            this.pictureBoxEuro_50.Name = "pictureBoxEuro_50";
            this.pictureBoxEuro_50.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_50.TabIndex = 11;
            this.pictureBoxEuro_50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_50.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_50
            // 
            this.ulblEuro_50.Location = new System.Drawing.Point(45, 113);
            this.ulblEuro_50.Name = "ulblEuro_50";
            this.ulblEuro_50.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_50.TabIndex = 12;
            this.ulblEuro_50.Text = "50 EUR";
            // 
            // xtbEuro_50
            // 
            this.xtbEuro_50.Location = new System.Drawing.Point(130, 111);
            this.xtbEuro_50.Name = "xtbEuro_50";
            this.xtbEuro_50.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_50.TabIndex = 13;
            this.xtbEuro_50.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_50.DigitsPredecimal = 5;
            this.xtbEuro_50.DigitsDecimal = 0;
            this.xtbEuro_50.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_50.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_50.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_50.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_50.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_20
            // 
            this.pictureBoxEuro_20.Location = new System.Drawing.Point(10, 136);
            this.pictureBoxEuro_20.Name = "pictureBoxEuro_20";
            this.pictureBoxEuro_20.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_20.TabIndex = 14;
            this.pictureBoxEuro_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_20.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_20
            // 
            this.ulblEuro_20.Location = new System.Drawing.Point(45, 138);
            this.ulblEuro_20.Name = "ulblEuro_20";
            this.ulblEuro_20.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_20.TabIndex = 15;
            this.ulblEuro_20.Text = "20 EUR";
            // 
            // xtbEuro_20
            // 
            this.xtbEuro_20.Location = new System.Drawing.Point(130, 136);
            this.xtbEuro_20.Name = "xtbEuro_20";
            this.xtbEuro_20.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_20.TabIndex = 16;
            this.xtbEuro_20.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_20.DigitsPredecimal = 5;
            this.xtbEuro_20.DigitsDecimal = 0;
            this.xtbEuro_20.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_20.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_20.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_20.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_20.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_10
            // 
            this.pictureBoxEuro_10.Location = new System.Drawing.Point(10, 161);
            this.pictureBoxEuro_10.Name = "pictureBoxEuro_10";
            this.pictureBoxEuro_10.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_10.TabIndex = 17;
            this.pictureBoxEuro_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_10.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_10
            // 
            this.ulblEuro_10.Location = new System.Drawing.Point(45, 163);
            this.ulblEuro_10.Name = "ulblEuro_10";
            this.ulblEuro_10.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_10.TabIndex = 18;
            this.ulblEuro_10.Text = "10 EUR";
            // 
            // xtbEuro_10
            // 
            this.xtbEuro_10.Location = new System.Drawing.Point(130, 161);
            this.xtbEuro_10.Name = "xtbEuro_10";
            this.xtbEuro_10.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_10.TabIndex = 19;
            this.xtbEuro_10.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_10.DigitsPredecimal = 5;
            this.xtbEuro_10.DigitsDecimal = 0;
            this.xtbEuro_10.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_10.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_10.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_10.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_10.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_5
            // 
            this.pictureBoxEuro_5.Location = new System.Drawing.Point(10, 186);
            this.pictureBoxEuro_5.Name = "pictureBoxEuro_5";
            this.pictureBoxEuro_5.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_5.TabIndex = 20;
            this.pictureBoxEuro_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_5.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_5
            // 
            this.ulblEuro_5.Location = new System.Drawing.Point(45, 188);
            this.ulblEuro_5.Name = "ulblEuro_5";
            this.ulblEuro_5.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_5.TabIndex = 21;
            this.ulblEuro_5.Text = "5 EUR";
            // 
            // xtbEuro_5
            // 
            this.xtbEuro_5.Location = new System.Drawing.Point(130, 186);
            this.xtbEuro_5.Name = "xtbEuro_5";
            this.xtbEuro_5.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_5.TabIndex = 22;
            this.xtbEuro_5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_5.DigitsPredecimal = 5;
            this.xtbEuro_5.DigitsDecimal = 0;
            this.xtbEuro_5.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_5.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_5.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_5.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_5.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_2
            // 
            this.pictureBoxEuro_2.Location = new System.Drawing.Point(10, 211);
            this.pictureBoxEuro_2.Name = "pictureBoxEuro_2";
            this.pictureBoxEuro_2.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_2.TabIndex = 23;
            this.pictureBoxEuro_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_2.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_2
            // 
            this.ulblEuro_2.Location = new System.Drawing.Point(45, 213);
            this.ulblEuro_2.Name = "ulblEuro_2";
            this.ulblEuro_2.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_2.TabIndex = 24;
            this.ulblEuro_2.Text = "2 EUR";
            // 
            // xtbEuro_2
            // 
            this.xtbEuro_2.Location = new System.Drawing.Point(130, 211);
            this.xtbEuro_2.Name = "xtbEuro_2";
            this.xtbEuro_2.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_2.TabIndex = 25;
            this.xtbEuro_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_2.DigitsPredecimal = 5;
            this.xtbEuro_2.DigitsDecimal = 0;
            this.xtbEuro_2.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_2.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuro_1
            // 
            this.pictureBoxEuro_1.Location = new System.Drawing.Point(10, 236);
            this.pictureBoxEuro_1.Name = "pictureBoxEuro_1";
            this.pictureBoxEuro_1.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuro_1.TabIndex = 26;
            this.pictureBoxEuro_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuro_1.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuro_1
            // 
            this.ulblEuro_1.Location = new System.Drawing.Point(45, 238);
            this.ulblEuro_1.Name = "ulblEuro_1";
            this.ulblEuro_1.Size = new System.Drawing.Size(80, 18);
            this.ulblEuro_1.TabIndex = 27;
            this.ulblEuro_1.Text = "1 EUR";
            // 
            // xtbEuro_1
            // 
            this.xtbEuro_1.Location = new System.Drawing.Point(130, 236);
            this.xtbEuro_1.Name = "xtbEuro_1";
            this.xtbEuro_1.Size = new System.Drawing.Size(80, 20);
            this.xtbEuro_1.TabIndex = 28;
            this.xtbEuro_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuro_1.DigitsPredecimal = 5;
            this.xtbEuro_1.DigitsDecimal = 0;
            this.xtbEuro_1.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuro_1.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuro_1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuro_1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuro_1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuroCent_50
            // 
            this.pictureBoxEuroCent_50.Location = new System.Drawing.Point(10, 261);
            this.pictureBoxEuroCent_50.Name = "pictureBoxEuroCent_50";
            this.pictureBoxEuroCent_50.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuroCent_50.TabIndex = 29;
            this.pictureBoxEuroCent_50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuroCent_50.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuroCent_50
            // 
            this.ulblEuroCent_50.Location = new System.Drawing.Point(45, 263);
            this.ulblEuroCent_50.Name = "ulblEuroCent_50";
            this.ulblEuroCent_50.Size = new System.Drawing.Size(80, 18);
            this.ulblEuroCent_50.TabIndex = 30;
            this.ulblEuroCent_50.Text = "50 Cent";
            // 
            // xtbEuroCent_50
            // 
            this.xtbEuroCent_50.Location = new System.Drawing.Point(130, 261);
            this.xtbEuroCent_50.Name = "xtbEuroCent_50";
            this.xtbEuroCent_50.Size = new System.Drawing.Size(80, 20);
            this.xtbEuroCent_50.TabIndex = 31;
            this.xtbEuroCent_50.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuroCent_50.DigitsPredecimal = 5;
            this.xtbEuroCent_50.DigitsDecimal = 0;
            this.xtbEuroCent_50.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuroCent_50.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuroCent_50.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuroCent_50.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuroCent_50.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuroCent_20
            // 
            this.pictureBoxEuroCent_20.Location = new System.Drawing.Point(10, 286);
            this.pictureBoxEuroCent_20.Name = "pictureBoxEuroCent_20";
            this.pictureBoxEuroCent_20.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuroCent_20.TabIndex = 32;
            this.pictureBoxEuroCent_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuroCent_20.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuroCent_20
            // 
            this.ulblEuroCent_20.Location = new System.Drawing.Point(45, 288);
            this.ulblEuroCent_20.Name = "ulblEuroCent_20";
            this.ulblEuroCent_20.Size = new System.Drawing.Size(80, 18);
            this.ulblEuroCent_20.TabIndex = 33;
            this.ulblEuroCent_20.Text = "20 Cent";
            // 
            // xtbEuroCent_20
            // 
            this.xtbEuroCent_20.Location = new System.Drawing.Point(130, 286);
            this.xtbEuroCent_20.Name = "xtbEuroCent_20";
            this.xtbEuroCent_20.Size = new System.Drawing.Size(80, 20);
            this.xtbEuroCent_20.TabIndex = 34;
            this.xtbEuroCent_20.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuroCent_20.DigitsPredecimal = 5;
            this.xtbEuroCent_20.DigitsDecimal = 0;
            this.xtbEuroCent_20.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuroCent_20.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuroCent_20.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuroCent_20.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuroCent_20.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuroCent_10
            // 
            this.pictureBoxEuroCent_10.Location = new System.Drawing.Point(10, 311);
            this.pictureBoxEuroCent_10.Name = "pictureBoxEuroCent_10";
            this.pictureBoxEuroCent_10.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuroCent_10.TabIndex = 35;
            this.pictureBoxEuroCent_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuroCent_10.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuroCent_10
            // 
            this.ulblEuroCent_10.Location = new System.Drawing.Point(45, 313);
            this.ulblEuroCent_10.Name = "ulblEuroCent_10";
            this.ulblEuroCent_10.Size = new System.Drawing.Size(80, 18);
            this.ulblEuroCent_10.TabIndex = 36;
            this.ulblEuroCent_10.Text = "10 Cent";
            // 
            // xtbEuroCent_10
            // 
            this.xtbEuroCent_10.Location = new System.Drawing.Point(130, 311);
            this.xtbEuroCent_10.Name = "xtbEuroCent_10";
            this.xtbEuroCent_10.Size = new System.Drawing.Size(80, 20);
            this.xtbEuroCent_10.TabIndex = 37;
            this.xtbEuroCent_10.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuroCent_10.DigitsPredecimal = 5;
            this.xtbEuroCent_10.DigitsDecimal = 0;
            this.xtbEuroCent_10.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuroCent_10.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuroCent_10.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuroCent_10.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuroCent_10.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuroCent_5
            // 
            this.pictureBoxEuroCent_5.Location = new System.Drawing.Point(10, 336);
            this.pictureBoxEuroCent_5.Name = "pictureBoxEuroCent_5";
            this.pictureBoxEuroCent_5.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuroCent_5.TabIndex = 38;
            this.pictureBoxEuroCent_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuroCent_5.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuroCent_5
            // 
            this.ulblEuroCent_5.Location = new System.Drawing.Point(45, 338);
            this.ulblEuroCent_5.Name = "ulblEuroCent_5";
            this.ulblEuroCent_5.Size = new System.Drawing.Size(80, 18);
            this.ulblEuroCent_5.TabIndex = 39;
            this.ulblEuroCent_5.Text = "5 Cent";
            // 
            // xtbEuroCent_5
            // 
            this.xtbEuroCent_5.Location = new System.Drawing.Point(130, 336);
            this.xtbEuroCent_5.Name = "xtbEuroCent_5";
            this.xtbEuroCent_5.Size = new System.Drawing.Size(80, 20);
            this.xtbEuroCent_5.TabIndex = 40;
            this.xtbEuroCent_5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuroCent_5.DigitsPredecimal = 5;
            this.xtbEuroCent_5.DigitsDecimal = 0;
            this.xtbEuroCent_5.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuroCent_5.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuroCent_5.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuroCent_5.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuroCent_5.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuroCent_2
            // 
            this.pictureBoxEuroCent_2.Location = new System.Drawing.Point(10, 361);
            this.pictureBoxEuroCent_2.Name = "pictureBoxEuroCent_2";
            this.pictureBoxEuroCent_2.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuroCent_2.TabIndex = 41;
            this.pictureBoxEuroCent_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuroCent_2.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuroCent_2
            // 
            this.ulblEuroCent_2.Location = new System.Drawing.Point(45, 363);
            this.ulblEuroCent_2.Name = "ulblEuroCent_2";
            this.ulblEuroCent_2.Size = new System.Drawing.Size(80, 18);
            this.ulblEuroCent_2.TabIndex = 42;
            this.ulblEuroCent_2.Text = "2 Cent";
            // 
            // xtbEuroCent_2
            // 
            this.xtbEuroCent_2.Location = new System.Drawing.Point(130, 361);
            this.xtbEuroCent_2.Name = "xtbEuroCent_2";
            this.xtbEuroCent_2.Size = new System.Drawing.Size(80, 20);
            this.xtbEuroCent_2.TabIndex = 43;
            this.xtbEuroCent_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuroCent_2.DigitsPredecimal = 5;
            this.xtbEuroCent_2.DigitsDecimal = 0;
            this.xtbEuroCent_2.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuroCent_2.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuroCent_2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuroCent_2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuroCent_2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxEuroCent_1
            // 
            this.pictureBoxEuroCent_1.Location = new System.Drawing.Point(10, 386);
            this.pictureBoxEuroCent_1.Name = "pictureBoxEuroCent_1";
            this.pictureBoxEuroCent_1.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxEuroCent_1.TabIndex = 44;
            this.pictureBoxEuroCent_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxEuroCent_1.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblEuroCent_1
            // 
            this.ulblEuroCent_1.Location = new System.Drawing.Point(45, 388);
            this.ulblEuroCent_1.Name = "ulblEuroCent_1";
            this.ulblEuroCent_1.Size = new System.Drawing.Size(80, 18);
            this.ulblEuroCent_1.TabIndex = 45;
            this.ulblEuroCent_1.Text = "1 Cent";
            // 
            // xtbEuroCent_1
            // 
            this.xtbEuroCent_1.Location = new System.Drawing.Point(130, 386);
            this.xtbEuroCent_1.Name = "xtbEuroCent_1";
            this.xtbEuroCent_1.Size = new System.Drawing.Size(80, 20);
            this.xtbEuroCent_1.TabIndex = 46;
            this.xtbEuroCent_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbEuroCent_1.DigitsPredecimal = 5;
            this.xtbEuroCent_1.DigitsDecimal = 0;
            this.xtbEuroCent_1.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbEuroCent_1.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbEuroCent_1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbEuroCent_1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbEuroCent_1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // cbGesamtEUR
            // 
            this.cbGesamtEUR.Location = new System.Drawing.Point(10, 416);
            this.cbGesamtEUR.Name = "cbGesamtEUR";
            this.cbGesamtEUR.Size = new System.Drawing.Size(300, 22);
            this.cbGesamtEUR.TabIndex = 47;
            this.cbGesamtEUR.Text = "Nur Gesamtbetrag eingeben";
            this.cbGesamtEUR.CheckedChanged += new System.EventHandler(this.cbGesamtEUR_CheckedChanged);
            // 
            // groupBoxCHF
            // 
            this.groupBoxCHF.Controls.Add(this.ultraLabel18);
            this.groupBoxCHF.Controls.Add(this.ultraLabel34);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_1000);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_1000);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_1000);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_200);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_200);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_200);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_100);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_100);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_100);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_50);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_50);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_50);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_20);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_20);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_20);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_10);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_10);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_10);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_5);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_5);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_5);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_2);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_2);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_2);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_1);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_1);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_1);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_halb);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_halb);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_halb);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_Rp_20);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_Rp_20);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_Rp_20);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_Rp_10);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_Rp_10);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_Rp_10);
            this.groupBoxCHF.Controls.Add(this.pictureBoxCHF_Rp_5);
            this.groupBoxCHF.Controls.Add(this.ulblCHF_Rp_5);
            this.groupBoxCHF.Controls.Add(this.xtbCHF_Rp_5);
            this.groupBoxCHF.Controls.Add(this.cbGesamtCHF);
            this.groupBoxCHF.Location = new System.Drawing.Point(15, 45);
            this.groupBoxCHF.Name = "groupBoxCHF";
            this.groupBoxCHF.Size = new System.Drawing.Size(330, 445);
            this.groupBoxCHF.TabIndex = 3;
            this.groupBoxCHF.Text = "CHF";
            this.groupBoxCHF.Visible = false;
            // 
            // ultraLabel18
            // 
            this.ultraLabel18.Location = new System.Drawing.Point(45, 15);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(80, 18);
            this.ultraLabel18.TabIndex = 0;
            this.ultraLabel18.Text = "Stückelung";
            // 
            // ultraLabel34
            // 
            this.ultraLabel34.Location = new System.Drawing.Point(130, 15);
            this.ultraLabel34.Name = "ultraLabel34";
            this.ultraLabel34.Size = new System.Drawing.Size(80, 18);
            this.ultraLabel34.TabIndex = 1;
            this.ultraLabel34.Text = "Anzahl";
            // 
            // pictureBoxCHF_1000
            // 
            this.pictureBoxCHF_1000.Location = new System.Drawing.Point(10, 36);
            this.pictureBoxCHF_1000.Name = "pictureBoxCHF_1000";
            this.pictureBoxCHF_1000.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_1000.TabIndex = 2;
            this.pictureBoxCHF_1000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_1000.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_1000
            // 
            this.ulblCHF_1000.Location = new System.Drawing.Point(45, 38);
            this.ulblCHF_1000.Name = "ulblCHF_1000";
            this.ulblCHF_1000.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_1000.TabIndex = 3;
            this.ulblCHF_1000.Text = "1000 CHF";
            // 
            // xtbCHF_1000
            // 
            this.xtbCHF_1000.Location = new System.Drawing.Point(130, 36);
            this.xtbCHF_1000.Name = "xtbCHF_1000";
            this.xtbCHF_1000.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_1000.TabIndex = 4;
            this.xtbCHF_1000.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_1000.DigitsPredecimal = 5;
            this.xtbCHF_1000.DigitsDecimal = 0;
            this.xtbCHF_1000.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_1000.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_1000.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_1000.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_1000.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_200
            // 
            this.pictureBoxCHF_200.Location = new System.Drawing.Point(10, 61);
            this.pictureBoxCHF_200.Name = "pictureBoxCHF_200";
            this.pictureBoxCHF_200.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_200.TabIndex = 5;
            this.pictureBoxCHF_200.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_200.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_200
            // 
            this.ulblCHF_200.Location = new System.Drawing.Point(45, 63);
            this.ulblCHF_200.Name = "ulblCHF_200";
            this.ulblCHF_200.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_200.TabIndex = 6;
            this.ulblCHF_200.Text = "200 CHF";
            // 
            // xtbCHF_200
            // 
            this.xtbCHF_200.Location = new System.Drawing.Point(130, 61);
            this.xtbCHF_200.Name = "xtbCHF_200";
            this.xtbCHF_200.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_200.TabIndex = 7;
            this.xtbCHF_200.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_200.DigitsPredecimal = 5;
            this.xtbCHF_200.DigitsDecimal = 0;
            this.xtbCHF_200.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_200.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_200.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_200.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_200.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_100
            // 
            this.pictureBoxCHF_100.Location = new System.Drawing.Point(10, 86);
            this.pictureBoxCHF_100.Name = "pictureBoxCHF_100";
            this.pictureBoxCHF_100.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_100.TabIndex = 8;
            this.pictureBoxCHF_100.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_100.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_100
            // 
            this.ulblCHF_100.Location = new System.Drawing.Point(45, 88);
            this.ulblCHF_100.Name = "ulblCHF_100";
            this.ulblCHF_100.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_100.TabIndex = 9;
            this.ulblCHF_100.Text = "100 CHF";
            // 
            // xtbCHF_100
            // 
            this.xtbCHF_100.Location = new System.Drawing.Point(130, 86);
            this.xtbCHF_100.Name = "xtbCHF_100";
            this.xtbCHF_100.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_100.TabIndex = 10;
            this.xtbCHF_100.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_100.DigitsPredecimal = 5;
            this.xtbCHF_100.DigitsDecimal = 0;
            this.xtbCHF_100.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_100.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_100.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_100.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_100.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_50
            // 
            this.pictureBoxCHF_50.Location = new System.Drawing.Point(10, 111);
            this.pictureBoxCHF_50.Name = "pictureBoxCHF_50";
            this.pictureBoxCHF_50.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_50.TabIndex = 11;
            this.pictureBoxCHF_50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_50.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_50
            // 
            this.ulblCHF_50.Location = new System.Drawing.Point(45, 113);
            this.ulblCHF_50.Name = "ulblCHF_50";
            this.ulblCHF_50.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_50.TabIndex = 12;
            this.ulblCHF_50.Text = "50 CHF";
            // 
            // xtbCHF_50
            // 
            this.xtbCHF_50.Location = new System.Drawing.Point(130, 111);
            this.xtbCHF_50.Name = "xtbCHF_50";
            this.xtbCHF_50.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_50.TabIndex = 13;
            this.xtbCHF_50.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_50.DigitsPredecimal = 5;
            this.xtbCHF_50.DigitsDecimal = 0;
            this.xtbCHF_50.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_50.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_50.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_50.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_50.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_20
            // 
            this.pictureBoxCHF_20.Location = new System.Drawing.Point(10, 136);
            this.pictureBoxCHF_20.Name = "pictureBoxCHF_20";
            this.pictureBoxCHF_20.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_20.TabIndex = 14;
            this.pictureBoxCHF_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_20.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_20
            // 
            this.ulblCHF_20.Location = new System.Drawing.Point(45, 138);
            this.ulblCHF_20.Name = "ulblCHF_20";
            this.ulblCHF_20.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_20.TabIndex = 15;
            this.ulblCHF_20.Text = "20 CHF";
            // 
            // xtbCHF_20
            // 
            this.xtbCHF_20.Location = new System.Drawing.Point(130, 136);
            this.xtbCHF_20.Name = "xtbCHF_20";
            this.xtbCHF_20.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_20.TabIndex = 16;
            this.xtbCHF_20.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_20.DigitsPredecimal = 5;
            this.xtbCHF_20.DigitsDecimal = 0;
            this.xtbCHF_20.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_20.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_20.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_20.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_20.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_10
            // 
            this.pictureBoxCHF_10.Location = new System.Drawing.Point(10, 161);
            this.pictureBoxCHF_10.Name = "pictureBoxCHF_10";
            this.pictureBoxCHF_10.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_10.TabIndex = 17;
            this.pictureBoxCHF_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_10.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_10
            // 
            this.ulblCHF_10.Location = new System.Drawing.Point(45, 163);
            this.ulblCHF_10.Name = "ulblCHF_10";
            this.ulblCHF_10.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_10.TabIndex = 18;
            this.ulblCHF_10.Text = "10 CHF";
            // 
            // xtbCHF_10
            // 
            this.xtbCHF_10.Location = new System.Drawing.Point(130, 161);
            this.xtbCHF_10.Name = "xtbCHF_10";
            this.xtbCHF_10.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_10.TabIndex = 19;
            this.xtbCHF_10.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_10.DigitsPredecimal = 5;
            this.xtbCHF_10.DigitsDecimal = 0;
            this.xtbCHF_10.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_10.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_10.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_10.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_10.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_5
            // 
            this.pictureBoxCHF_5.Location = new System.Drawing.Point(10, 186);
            this.pictureBoxCHF_5.Name = "pictureBoxCHF_5";
            this.pictureBoxCHF_5.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_5.TabIndex = 20;
            this.pictureBoxCHF_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_5.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_5
            // 
            this.ulblCHF_5.Location = new System.Drawing.Point(45, 188);
            this.ulblCHF_5.Name = "ulblCHF_5";
            this.ulblCHF_5.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_5.TabIndex = 21;
            this.ulblCHF_5.Text = "5 CHF";
            // 
            // xtbCHF_5
            // 
            this.xtbCHF_5.Location = new System.Drawing.Point(130, 186);
            this.xtbCHF_5.Name = "xtbCHF_5";
            this.xtbCHF_5.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_5.TabIndex = 22;
            this.xtbCHF_5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_5.DigitsPredecimal = 5;
            this.xtbCHF_5.DigitsDecimal = 0;
            this.xtbCHF_5.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_5.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_5.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_5.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_5.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_2
            // 
            this.pictureBoxCHF_2.Location = new System.Drawing.Point(10, 211);
            this.pictureBoxCHF_2.Name = "pictureBoxCHF_2";
            this.pictureBoxCHF_2.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_2.TabIndex = 23;
            this.pictureBoxCHF_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_2.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_2
            // 
            this.ulblCHF_2.Location = new System.Drawing.Point(45, 213);
            this.ulblCHF_2.Name = "ulblCHF_2";
            this.ulblCHF_2.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_2.TabIndex = 24;
            this.ulblCHF_2.Text = "2 CHF";
            // 
            // xtbCHF_2
            // 
            this.xtbCHF_2.Location = new System.Drawing.Point(130, 211);
            this.xtbCHF_2.Name = "xtbCHF_2";
            this.xtbCHF_2.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_2.TabIndex = 25;
            this.xtbCHF_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_2.DigitsPredecimal = 5;
            this.xtbCHF_2.DigitsDecimal = 0;
            this.xtbCHF_2.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_2.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_1
            // 
            this.pictureBoxCHF_1.Location = new System.Drawing.Point(10, 236);
            this.pictureBoxCHF_1.Name = "pictureBoxCHF_1";
            this.pictureBoxCHF_1.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_1.TabIndex = 26;
            this.pictureBoxCHF_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_1.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_1
            // 
            this.ulblCHF_1.Location = new System.Drawing.Point(45, 238);
            this.ulblCHF_1.Name = "ulblCHF_1";
            this.ulblCHF_1.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_1.TabIndex = 27;
            this.ulblCHF_1.Text = "1 CHF";
            // 
            // xtbCHF_1
            // 
            this.xtbCHF_1.Location = new System.Drawing.Point(130, 236);
            this.xtbCHF_1.Name = "xtbCHF_1";
            this.xtbCHF_1.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_1.TabIndex = 28;
            this.xtbCHF_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_1.DigitsPredecimal = 5;
            this.xtbCHF_1.DigitsDecimal = 0;
            this.xtbCHF_1.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_1.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_halb
            // 
            this.pictureBoxCHF_halb.Location = new System.Drawing.Point(10, 261);
            this.pictureBoxCHF_halb.Name = "pictureBoxCHF_halb";
            this.pictureBoxCHF_halb.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_halb.TabIndex = 29;
            this.pictureBoxCHF_halb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_halb.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_halb
            // 
            this.ulblCHF_halb.Location = new System.Drawing.Point(45, 263);
            this.ulblCHF_halb.Name = "ulblCHF_halb";
            this.ulblCHF_halb.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_halb.TabIndex = 30;
            this.ulblCHF_halb.Text = "1/2 CHF";
            // 
            // xtbCHF_halb
            // 
            this.xtbCHF_halb.Location = new System.Drawing.Point(130, 261);
            this.xtbCHF_halb.Name = "xtbCHF_halb";
            this.xtbCHF_halb.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_halb.TabIndex = 31;
            this.xtbCHF_halb.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_halb.DigitsPredecimal = 5;
            this.xtbCHF_halb.DigitsDecimal = 0;
            this.xtbCHF_halb.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_halb.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_halb.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_halb.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_halb.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_Rp_20
            // 
            this.pictureBoxCHF_Rp_20.Location = new System.Drawing.Point(10, 286);
            this.pictureBoxCHF_Rp_20.Name = "pictureBoxCHF_Rp_20";
            this.pictureBoxCHF_Rp_20.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_Rp_20.TabIndex = 32;
            this.pictureBoxCHF_Rp_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_Rp_20.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_Rp_20
            // 
            this.ulblCHF_Rp_20.Location = new System.Drawing.Point(45, 288);
            this.ulblCHF_Rp_20.Name = "ulblCHF_Rp_20";
            this.ulblCHF_Rp_20.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_Rp_20.TabIndex = 33;
            this.ulblCHF_Rp_20.Text = "20 Rp.";
            // 
            // xtbCHF_Rp_20
            // 
            this.xtbCHF_Rp_20.Location = new System.Drawing.Point(130, 286);
            this.xtbCHF_Rp_20.Name = "xtbCHF_Rp_20";
            this.xtbCHF_Rp_20.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_Rp_20.TabIndex = 34;
            this.xtbCHF_Rp_20.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_Rp_20.DigitsPredecimal = 5;
            this.xtbCHF_Rp_20.DigitsDecimal = 0;
            this.xtbCHF_Rp_20.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_Rp_20.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_Rp_20.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_Rp_20.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_Rp_20.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_Rp_10
            // 
            this.pictureBoxCHF_Rp_10.Location = new System.Drawing.Point(10, 311);
            this.pictureBoxCHF_Rp_10.Name = "pictureBoxCHF_Rp_10";
            this.pictureBoxCHF_Rp_10.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_Rp_10.TabIndex = 35;
            this.pictureBoxCHF_Rp_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_Rp_10.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_Rp_10
            // 
            this.ulblCHF_Rp_10.Location = new System.Drawing.Point(45, 313);
            this.ulblCHF_Rp_10.Name = "ulblCHF_Rp_10";
            this.ulblCHF_Rp_10.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_Rp_10.TabIndex = 36;
            this.ulblCHF_Rp_10.Text = "10 Rp.";
            // 
            // xtbCHF_Rp_10
            // 
            this.xtbCHF_Rp_10.Location = new System.Drawing.Point(130, 311);
            this.xtbCHF_Rp_10.Name = "xtbCHF_Rp_10";
            this.xtbCHF_Rp_10.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_Rp_10.TabIndex = 37;
            this.xtbCHF_Rp_10.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_Rp_10.DigitsPredecimal = 5;
            this.xtbCHF_Rp_10.DigitsDecimal = 0;
            this.xtbCHF_Rp_10.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_Rp_10.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_Rp_10.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_Rp_10.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_Rp_10.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // pictureBoxCHF_Rp_5
            // 
            this.pictureBoxCHF_Rp_5.Location = new System.Drawing.Point(10, 336);
            this.pictureBoxCHF_Rp_5.Name = "pictureBoxCHF_Rp_5";
            this.pictureBoxCHF_Rp_5.Size = new System.Drawing.Size(30, 20);
            this.pictureBoxCHF_Rp_5.TabIndex = 38;
            this.pictureBoxCHF_Rp_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxCHF_Rp_5.Click += new System.EventHandler(this.pictureBox_Click);
            // 
            // ulblCHF_Rp_5
            // 
            this.ulblCHF_Rp_5.Location = new System.Drawing.Point(45, 338);
            this.ulblCHF_Rp_5.Name = "ulblCHF_Rp_5";
            this.ulblCHF_Rp_5.Size = new System.Drawing.Size(80, 18);
            this.ulblCHF_Rp_5.TabIndex = 39;
            this.ulblCHF_Rp_5.Text = "5 Rp.";
            // 
            // xtbCHF_Rp_5
            // 
            this.xtbCHF_Rp_5.Location = new System.Drawing.Point(130, 336);
            this.xtbCHF_Rp_5.Name = "xtbCHF_Rp_5";
            this.xtbCHF_Rp_5.Size = new System.Drawing.Size(80, 20);
            this.xtbCHF_Rp_5.TabIndex = 40;
            this.xtbCHF_Rp_5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbCHF_Rp_5.DigitsPredecimal = 5;
            this.xtbCHF_Rp_5.DigitsDecimal = 0;
            this.xtbCHF_Rp_5.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbCHF_Rp_5.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbCHF_Rp_5.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbCHF_Rp_5.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbCHF_Rp_5.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // cbGesamtCHF
            // 
            this.cbGesamtCHF.Location = new System.Drawing.Point(10, 366);
            this.cbGesamtCHF.Name = "cbGesamtCHF";
            this.cbGesamtCHF.Size = new System.Drawing.Size(300, 22);
            this.cbGesamtCHF.TabIndex = 41;
            this.cbGesamtCHF.Text = "Nur Gesamtbetrag eingeben";
            this.cbGesamtCHF.CheckedChanged += new System.EventHandler(this.cbGesamtCHF_CheckedChanged);
            // 
            // groupBoxWaehrungen
            // 
            this.groupBoxWaehrungen.Controls.Add(this.ultraLabel19);
            this.groupBoxWaehrungen.Controls.Add(this.ultraLabel28);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_1);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_1);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_2);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_2);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_3);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_3);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_4);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_4);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_5);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_5);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_6);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_6);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_7);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_7);
            this.groupBoxWaehrungen.Controls.Add(this.lblGesamt_8);
            this.groupBoxWaehrungen.Controls.Add(this.xtbGesamt_8);
            this.groupBoxWaehrungen.Location = new System.Drawing.Point(355, 45);
            this.groupBoxWaehrungen.Name = "groupBoxWaehrungen";
            this.groupBoxWaehrungen.Size = new System.Drawing.Size(180, 260);
            this.groupBoxWaehrungen.TabIndex = 4;
            this.groupBoxWaehrungen.Text = "Gesamt";
            // 
            // ultraLabel19
            // 
            this.ultraLabel19.Location = new System.Drawing.Point(10, 15);
            this.ultraLabel19.Name = "ultraLabel19";
            this.ultraLabel19.Size = new System.Drawing.Size(50, 18);
            this.ultraLabel19.TabIndex = 0;
            this.ultraLabel19.Text = "Währ.";
            // 
            // ultraLabel28
            // 
            this.ultraLabel28.Location = new System.Drawing.Point(65, 15);
            this.ultraLabel28.Name = "ultraLabel28";
            this.ultraLabel28.Size = new System.Drawing.Size(100, 18);
            this.ultraLabel28.TabIndex = 1;
            this.ultraLabel28.Text = "Betrag";
            // 
            // lblGesamt_1
            // 
            this.lblGesamt_1.Location = new System.Drawing.Point(10, 38);
            this.lblGesamt_1.Name = "lblGesamt_1";
            this.lblGesamt_1.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_1.TabIndex = 2;
            this.lblGesamt_1.Text = "";
            // 
            // xtbGesamt_1
            // 
            this.xtbGesamt_1.Location = new System.Drawing.Point(65, 36);
            this.xtbGesamt_1.Name = "xtbGesamt_1";
            this.xtbGesamt_1.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_1.TabIndex = 3;
            this.xtbGesamt_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_1.DigitsPredecimal = 7;
            this.xtbGesamt_1.DigitsDecimal = 2;
            this.xtbGesamt_1.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_1.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_2
            // 
            this.lblGesamt_2.Location = new System.Drawing.Point(10, 64);
            this.lblGesamt_2.Name = "lblGesamt_2";
            this.lblGesamt_2.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_2.TabIndex = 4;
            this.lblGesamt_2.Text = "";
            // 
            // xtbGesamt_2
            // 
            this.xtbGesamt_2.Location = new System.Drawing.Point(65, 62);
            this.xtbGesamt_2.Name = "xtbGesamt_2";
            this.xtbGesamt_2.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_2.TabIndex = 5;
            this.xtbGesamt_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_2.DigitsPredecimal = 7;
            this.xtbGesamt_2.DigitsDecimal = 2;
            this.xtbGesamt_2.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_2.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_3
            // 
            this.lblGesamt_3.Location = new System.Drawing.Point(10, 90);
            this.lblGesamt_3.Name = "lblGesamt_3";
            this.lblGesamt_3.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_3.TabIndex = 6;
            this.lblGesamt_3.Text = "";
            // 
            // xtbGesamt_3
            // 
            this.xtbGesamt_3.Location = new System.Drawing.Point(65, 88);
            this.xtbGesamt_3.Name = "xtbGesamt_3";
            this.xtbGesamt_3.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_3.TabIndex = 7;
            this.xtbGesamt_3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_3.DigitsPredecimal = 7;
            this.xtbGesamt_3.DigitsDecimal = 2;
            this.xtbGesamt_3.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_3.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_3.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_3.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_3.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_4
            // 
            this.lblGesamt_4.Location = new System.Drawing.Point(10, 116);
            this.lblGesamt_4.Name = "lblGesamt_4";
            this.lblGesamt_4.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_4.TabIndex = 8;
            this.lblGesamt_4.Text = "";
            // 
            // xtbGesamt_4
            // 
            this.xtbGesamt_4.Location = new System.Drawing.Point(65, 114);
            this.xtbGesamt_4.Name = "xtbGesamt_4";
            this.xtbGesamt_4.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_4.TabIndex = 9;
            this.xtbGesamt_4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_4.DigitsPredecimal = 7;
            this.xtbGesamt_4.DigitsDecimal = 2;
            this.xtbGesamt_4.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_4.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_4.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_4.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_4.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_5
            // 
            this.lblGesamt_5.Location = new System.Drawing.Point(10, 142);
            this.lblGesamt_5.Name = "lblGesamt_5";
            this.lblGesamt_5.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_5.TabIndex = 10;
            this.lblGesamt_5.Text = "";
            // 
            // xtbGesamt_5
            // 
            this.xtbGesamt_5.Location = new System.Drawing.Point(65, 140);
            this.xtbGesamt_5.Name = "xtbGesamt_5";
            this.xtbGesamt_5.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_5.TabIndex = 11;
            this.xtbGesamt_5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_5.DigitsPredecimal = 7;
            this.xtbGesamt_5.DigitsDecimal = 2;
            this.xtbGesamt_5.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_5.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_5.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_5.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_5.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_6
            // 
            this.lblGesamt_6.Location = new System.Drawing.Point(10, 168);
            this.lblGesamt_6.Name = "lblGesamt_6";
            this.lblGesamt_6.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_6.TabIndex = 12;
            this.lblGesamt_6.Text = "";
            // 
            // xtbGesamt_6
            // 
            this.xtbGesamt_6.Location = new System.Drawing.Point(65, 166);
            this.xtbGesamt_6.Name = "xtbGesamt_6";
            this.xtbGesamt_6.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_6.TabIndex = 13;
            this.xtbGesamt_6.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_6.DigitsPredecimal = 7;
            this.xtbGesamt_6.DigitsDecimal = 2;
            this.xtbGesamt_6.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_6.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_6.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_6.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_6.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_7
            // 
            this.lblGesamt_7.Location = new System.Drawing.Point(10, 194);
            this.lblGesamt_7.Name = "lblGesamt_7";
            this.lblGesamt_7.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_7.TabIndex = 14;
            this.lblGesamt_7.Text = "";
            // 
            // xtbGesamt_7
            // 
            this.xtbGesamt_7.Location = new System.Drawing.Point(65, 192);
            this.xtbGesamt_7.Name = "xtbGesamt_7";
            this.xtbGesamt_7.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_7.TabIndex = 15;
            this.xtbGesamt_7.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_7.DigitsPredecimal = 7;
            this.xtbGesamt_7.DigitsDecimal = 2;
            this.xtbGesamt_7.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_7.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_7.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_7.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_7.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // lblGesamt_8
            // 
            this.lblGesamt_8.Location = new System.Drawing.Point(10, 220);
            this.lblGesamt_8.Name = "lblGesamt_8";
            this.lblGesamt_8.Size = new System.Drawing.Size(50, 18);
            this.lblGesamt_8.TabIndex = 16;
            this.lblGesamt_8.Text = "";
            // 
            // xtbGesamt_8
            // 
            this.xtbGesamt_8.Location = new System.Drawing.Point(65, 218);
            this.xtbGesamt_8.Name = "xtbGesamt_8";
            this.xtbGesamt_8.Size = new System.Drawing.Size(100, 20);
            this.xtbGesamt_8.TabIndex = 17;
            this.xtbGesamt_8.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbGesamt_8.DigitsPredecimal = 7;
            this.xtbGesamt_8.DigitsDecimal = 2;
            this.xtbGesamt_8.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbGesamt_8.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbGesamt_8.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbGesamt_8.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbGesamt_8.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn7
            // 
            this.btn7.Location = new System.Drawing.Point(550, 45);
            this.btn7.Name = "btn7";
            this.btn7.Size = new System.Drawing.Size(55, 55);
            this.btn7.TabIndex = 5;
            this.btn7.Text = "7";
            this.btn7.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn7.Click += new System.EventHandler(this.btn_Click);
            this.btn7.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn8
            // 
            this.btn8.Location = new System.Drawing.Point(610, 45);
            this.btn8.Name = "btn8";
            this.btn8.Size = new System.Drawing.Size(55, 55);
            this.btn8.TabIndex = 6;
            this.btn8.Text = "8";
            this.btn8.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn8.Click += new System.EventHandler(this.btn_Click);
            this.btn8.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn9
            // 
            this.btn9.Location = new System.Drawing.Point(670, 45);
            this.btn9.Name = "btn9";
            this.btn9.Size = new System.Drawing.Size(55, 55);
            this.btn9.TabIndex = 7;
            this.btn9.Text = "9";
            this.btn9.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn9.Click += new System.EventHandler(this.btn_Click);
            this.btn9.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn4
            // 
            this.btn4.Location = new System.Drawing.Point(550, 105);
            this.btn4.Name = "btn4";
            this.btn4.Size = new System.Drawing.Size(55, 55);
            this.btn4.TabIndex = 8;
            this.btn4.Text = "4";
            this.btn4.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn4.Click += new System.EventHandler(this.btn_Click);
            this.btn4.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn5
            // 
            this.btn5.Location = new System.Drawing.Point(610, 105);
            this.btn5.Name = "btn5";
            this.btn5.Size = new System.Drawing.Size(55, 55);
            this.btn5.TabIndex = 9;
            this.btn5.Text = "5";
            this.btn5.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn5.Click += new System.EventHandler(this.btn_Click);
            this.btn5.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn6
            // 
            this.btn6.Location = new System.Drawing.Point(670, 105);
            this.btn6.Name = "btn6";
            this.btn6.Size = new System.Drawing.Size(55, 55);
            this.btn6.TabIndex = 10;
            this.btn6.Text = "6";
            this.btn6.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn6.Click += new System.EventHandler(this.btn_Click);
            this.btn6.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn1
            // 
            this.btn1.Location = new System.Drawing.Point(550, 165);
            this.btn1.Name = "btn1";
            this.btn1.Size = new System.Drawing.Size(55, 55);
            this.btn1.TabIndex = 11;
            this.btn1.Text = "1";
            this.btn1.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn1.Click += new System.EventHandler(this.btn_Click);
            this.btn1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn2
            // 
            this.btn2.Location = new System.Drawing.Point(610, 165);
            this.btn2.Name = "btn2";
            this.btn2.Size = new System.Drawing.Size(55, 55);
            this.btn2.TabIndex = 12;
            this.btn2.Text = "2";
            this.btn2.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn2.Click += new System.EventHandler(this.btn_Click);
            this.btn2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn3
            // 
            this.btn3.Location = new System.Drawing.Point(670, 165);
            this.btn3.Name = "btn3";
            this.btn3.Size = new System.Drawing.Size(55, 55);
            this.btn3.TabIndex = 13;
            this.btn3.Text = "3";
            this.btn3.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn3.Click += new System.EventHandler(this.btn_Click);
            this.btn3.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btn0
            // 
            this.btn0.Location = new System.Drawing.Point(550, 225);
            this.btn0.Name = "btn0";
            this.btn0.Size = new System.Drawing.Size(55, 55);
            this.btn0.TabIndex = 14;
            this.btn0.Text = "0";
            this.btn0.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btn0.Click += new System.EventHandler(this.btn_Click);
            this.btn0.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btnDecSep
            // 
            this.btnDecSep.Location = new System.Drawing.Point(610, 225);
            this.btnDecSep.Name = "btnDecSep";
            this.btnDecSep.Size = new System.Drawing.Size(55, 55);
            this.btnDecSep.TabIndex = 15;
            this.btnDecSep.Text = ",";
            this.btnDecSep.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btnDecSep.Click += new System.EventHandler(this.btn_Click);
            this.btnDecSep.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btnBack
            // 
            this.btnBack.Location = new System.Drawing.Point(670, 225);
            this.btnBack.Name = "btnBack";
            this.btnBack.Size = new System.Drawing.Size(55, 55);
            this.btnBack.TabIndex = 16;
            this.btnBack.Text = "<-";
            this.btnBack.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btnBack.Click += new System.EventHandler(this.btn_Click);
            this.btnBack.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btnC
            // 
            this.btnC.Location = new System.Drawing.Point(550, 285);
            this.btnC.Name = "btnC";
            this.btnC.Size = new System.Drawing.Size(175, 45);
            this.btnC.TabIndex = 17;
            this.btnC.Text = "C";
            this.btnC.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold);
            this.btnC.Click += new System.EventHandler(this.btn_Click);
            this.btnC.KeyDown += new System.Windows.Forms.KeyEventHandler(this.control_KeyDown);
            // 
            // btnAbbrechen
            // 
            this.btnAbbrechen.Location = new System.Drawing.Point(355, 440);
            this.btnAbbrechen.Name = "btnAbbrechen";
            this.btnAbbrechen.Size = new System.Drawing.Size(175, 50);
            this.btnAbbrechen.TabIndex = 18;
            this.btnAbbrechen.Text = "Abbrechen";
            this.btnAbbrechen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold);
            this.btnAbbrechen.Click += new System.EventHandler(this.btnAbbrechen_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(550, 440);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(175, 50);
            this.btnOK.TabIndex = 19;
            this.btnOK.Text = "OK";
            this.btnOK.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold);
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // formKAPRBASQListeingabe
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(759, 524);
            this.ControlBox = false;
            this.Controls.Add(this.uGroupBox1);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "formKAPRBASQListeingabe";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Kassen-Istbestand eingeben";
            this.Shown += new System.EventHandler(this.formKAPRBASQListeingabe_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).EndInit();
            this.uGroupBox1.ResumeLayout(false);
            this.uGroupBox1.PerformLayout();
            this.groupBoxEUR.ResumeLayout(false);
            this.groupBoxEUR.PerformLayout();
            this.groupBoxCHF.ResumeLayout(false);
            this.groupBoxCHF.PerformLayout();
            this.groupBoxWaehrungen.ResumeLayout(false);
            this.groupBoxWaehrungen.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
