namespace TELDANIA
{
    partial class formTELDANIAstatistik
    {
        #region Vom Windows Form-Designer generierter Code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.uGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumVon = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.udtDatumBis = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ulblKassendatum = new Infragistics.Win.Misc.UltraLabel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.rbWareneingaenge = new System.Windows.Forms.RadioButton();
            this.rbUmbuIntern = new System.Windows.Forms.RadioButton();
            this.rbUmbuExtern = new System.Windows.Forms.RadioButton();
            this.uceLagerVon = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uceLagerAuf = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uceUmbuInternKomp = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uceBetriebVon = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uceBetriebAuf = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rbArtikelKomp = new System.Windows.Forms.RadioButton();
            this.rbLieferantArtikel = new System.Windows.Forms.RadioButton();
            this.ucbLieferantArtikelKomp = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rbBelegeWG = new System.Windows.Forms.RadioButton();
            this.rbEingangLieferant = new System.Windows.Forms.RadioButton();
            this.groupBoxArtikelBez = new System.Windows.Forms.GroupBox();
            this.rbArbezArtikelstamm = new System.Windows.Forms.RadioButton();
            this.rbArbezHist = new System.Windows.Forms.RadioButton();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.tbLief = new System.Windows.Forms.TextBox();
            this.uDropDownBtnLief = new Infragistics.Win.Misc.UltraDropDownButton();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.tbArtikel = new System.Windows.Forms.TextBox();
            this.uDropDownBtnArtikel = new Infragistics.Win.Misc.UltraDropDownButton();
            this.pictureBox14 = new System.Windows.Forms.PictureBox();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.tbArtikelKZ = new System.Windows.Forms.TextBox();
            this.pictureBox17 = new System.Windows.Forms.PictureBox();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.tbWG = new System.Windows.Forms.TextBox();
            this.uceWG = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.pictureBox13 = new System.Windows.Forms.PictureBox();
            this.uDropDownBtnLager = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ucbLagerGrupp = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKarten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uDropDownBtnKarten = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ucbRgOffen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgBezahlt = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uGroupBoxAusgabe = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnAusgabe = new System.Windows.Forms.Button();
            this.lblAusgabe = new System.Windows.Forms.Label();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.btnSchliessen = new System.Windows.Forms.Button();
            this.upccLief = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccArtikel = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccLager = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccKarten = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).BeginInit();
            this.uGroupBox1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBoxArtikelBez.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).BeginInit();
            this.uGroupBoxAusgabe.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerVon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerAuf)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceUmbuInternKomp)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBetriebVon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBetriebAuf)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWG)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.AutoScroll = true;
            this.panel1.Controls.Add(this.uGroupBox1);
            this.panel1.Location = new System.Drawing.Point(6, 6);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(990, 600);
            this.panel1.TabIndex = 0;
            // 
            // uGroupBox1
            // 
            this.uGroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uGroupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uGroupBox1.Controls.Add(this.ultraLabel3);
            this.uGroupBox1.Controls.Add(this.udtDatumVon);
            this.uGroupBox1.Controls.Add(this.udtDatumBis);
            this.uGroupBox1.Controls.Add(this.ulblKassendatum);
            this.uGroupBox1.Controls.Add(this.groupBox1);
            this.uGroupBox1.Controls.Add(this.uceLagerVon);
            this.uGroupBox1.Controls.Add(this.uceLagerAuf);
            this.uGroupBox1.Controls.Add(this.uceUmbuInternKomp);
            this.uGroupBox1.Controls.Add(this.uceBetriebVon);
            this.uGroupBox1.Controls.Add(this.uceBetriebAuf);
            this.uGroupBox1.Controls.Add(this.groupBox2);
            this.uGroupBox1.Controls.Add(this.groupBoxArtikelBez);
            this.uGroupBox1.Controls.Add(this.ultraLabel8);
            this.uGroupBox1.Controls.Add(this.tbLief);
            this.uGroupBox1.Controls.Add(this.uDropDownBtnLief);
            this.uGroupBox1.Controls.Add(this.pictureBox1);
            this.uGroupBox1.Controls.Add(this.ultraLabel4);
            this.uGroupBox1.Controls.Add(this.tbArtikel);
            this.uGroupBox1.Controls.Add(this.uDropDownBtnArtikel);
            this.uGroupBox1.Controls.Add(this.pictureBox14);
            this.uGroupBox1.Controls.Add(this.ultraLabel15);
            this.uGroupBox1.Controls.Add(this.tbArtikelKZ);
            this.uGroupBox1.Controls.Add(this.pictureBox17);
            this.uGroupBox1.Controls.Add(this.ultraLabel6);
            this.uGroupBox1.Controls.Add(this.tbWG);
            this.uGroupBox1.Controls.Add(this.uceWG);
            this.uGroupBox1.Controls.Add(this.pictureBox13);
            this.uGroupBox1.Controls.Add(this.uDropDownBtnLager);
            this.uGroupBox1.Controls.Add(this.ucbLagerGrupp);
            this.uGroupBox1.Controls.Add(this.ucbKarten);
            this.uGroupBox1.Controls.Add(this.uDropDownBtnKarten);
            this.uGroupBox1.Controls.Add(this.ultraLabel1);
            this.uGroupBox1.Controls.Add(this.ucbRgOffen);
            this.uGroupBox1.Controls.Add(this.ucbRgBezahlt);
            this.uGroupBox1.Location = new System.Drawing.Point(6, 6);
            this.uGroupBox1.Name = "uGroupBox1";
            this.uGroupBox1.Size = new System.Drawing.Size(966, 580);
            this.uGroupBox1.TabIndex = 0;
            this.uGroupBox1.Text = "Wareneingang Statistik";
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(20, 30);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(170, 22);
            this.ultraLabel3.TabIndex = 0;
            this.ultraLabel3.Text = "Datum von - bis:";
            // 
            // udtDatumVon
            // 
            this.udtDatumVon.Location = new System.Drawing.Point(200, 28);
            this.udtDatumVon.Name = "udtDatumVon";
            this.udtDatumVon.Size = new System.Drawing.Size(130, 24);
            this.udtDatumVon.TabIndex = 1;
            this.udtDatumVon.Enter += new System.EventHandler(this.textBox_Enter);
            this.udtDatumVon.Leave += new System.EventHandler(this.textBox_Leave);
            this.udtDatumVon.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.udtDatumVon.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            // 
            // udtDatumBis
            // 
            this.udtDatumBis.Location = new System.Drawing.Point(340, 28);
            this.udtDatumBis.Name = "udtDatumBis";
            this.udtDatumBis.Size = new System.Drawing.Size(130, 24);
            this.udtDatumBis.TabIndex = 2;
            this.udtDatumBis.Enter += new System.EventHandler(this.textBox_Enter);
            this.udtDatumBis.Leave += new System.EventHandler(this.textBox_Leave);
            this.udtDatumBis.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.udtDatumBis.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            // 
            // ulblKassendatum
            // 
            this.ulblKassendatum.Location = new System.Drawing.Point(500, 30);
            this.ulblKassendatum.Name = "ulblKassendatum";
            this.ulblKassendatum.Size = new System.Drawing.Size(200, 22);
            this.ulblKassendatum.TabIndex = 3;
            this.ulblKassendatum.Text = "Kassendatum";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.rbWareneingaenge);
            this.groupBox1.Controls.Add(this.rbUmbuIntern);
            this.groupBox1.Controls.Add(this.rbUmbuExtern);
            this.groupBox1.Location = new System.Drawing.Point(20, 65);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(300, 110);
            this.groupBox1.TabIndex = 4;
            this.groupBox1.Text = "Art";
            // 
            // rbWareneingaenge
            // 
            this.rbWareneingaenge.Checked = true;
            this.rbWareneingaenge.AutoSize = true;
            this.rbWareneingaenge.Location = new System.Drawing.Point(12, 22);
            this.rbWareneingaenge.Name = "rbWareneingaenge";
            this.rbWareneingaenge.Size = new System.Drawing.Size(270, 22);
            this.rbWareneingaenge.TabIndex = 0;
            this.rbWareneingaenge.Text = "Warenein-/ausgänge";
            // 
            // rbUmbuIntern
            // 
            this.rbUmbuIntern.AutoSize = true;
            this.rbUmbuIntern.Location = new System.Drawing.Point(12, 48);
            this.rbUmbuIntern.Name = "rbUmbuIntern";
            this.rbUmbuIntern.Size = new System.Drawing.Size(270, 22);
            this.rbUmbuIntern.TabIndex = 1;
            this.rbUmbuIntern.Text = "Umbuchungen intern";
            this.rbUmbuIntern.CheckedChanged += new System.EventHandler(this.rbUmbuIntern_CheckedChanged);
            // 
            // rbUmbuExtern
            // 
            this.rbUmbuExtern.AutoSize = true;
            this.rbUmbuExtern.Location = new System.Drawing.Point(12, 74);
            this.rbUmbuExtern.Name = "rbUmbuExtern";
            this.rbUmbuExtern.Size = new System.Drawing.Size(270, 22);
            this.rbUmbuExtern.TabIndex = 2;
            this.rbUmbuExtern.Text = "Umbuchungen extern";
            this.rbUmbuExtern.CheckedChanged += new System.EventHandler(this.rbUmbuExtern_CheckedChanged);
            // 
            // uceLagerVon
            // 
            this.uceLagerVon.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceLagerVon.Enabled = false;
            this.uceLagerVon.Location = new System.Drawing.Point(340, 90);
            this.uceLagerVon.Name = "uceLagerVon";
            this.uceLagerVon.Size = new System.Drawing.Size(190, 24);
            this.uceLagerVon.TabIndex = 5;
            // 
            // uceLagerAuf
            // 
            this.uceLagerAuf.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceLagerAuf.Enabled = false;
            this.uceLagerAuf.Location = new System.Drawing.Point(540, 90);
            this.uceLagerAuf.Name = "uceLagerAuf";
            this.uceLagerAuf.Size = new System.Drawing.Size(190, 24);
            this.uceLagerAuf.TabIndex = 6;
            // 
            // uceUmbuInternKomp
            // 
            this.uceUmbuInternKomp.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceUmbuInternKomp.Enabled = false;
            valueListItem1.DataValue = 0;
            valueListItem1.DisplayText = "pro Artikel";
            valueListItem2.DataValue = 1;
            valueListItem2.DisplayText = "komprimiert nach Warengruppen";
            valueListItem3.DataValue = 2;
            valueListItem3.DisplayText = "komprimiert nach Warenhauptgruppen";
            this.uceUmbuInternKomp.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            this.uceUmbuInternKomp.Location = new System.Drawing.Point(740, 90);
            this.uceUmbuInternKomp.Name = "uceUmbuInternKomp";
            this.uceUmbuInternKomp.Size = new System.Drawing.Size(200, 24);
            this.uceUmbuInternKomp.TabIndex = 7;
            // 
            // uceBetriebVon
            // 
            this.uceBetriebVon.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceBetriebVon.Enabled = false;
            this.uceBetriebVon.Location = new System.Drawing.Point(340, 140);
            this.uceBetriebVon.Name = "uceBetriebVon";
            this.uceBetriebVon.Size = new System.Drawing.Size(190, 24);
            this.uceBetriebVon.TabIndex = 8;
            // 
            // uceBetriebAuf
            // 
            this.uceBetriebAuf.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceBetriebAuf.Enabled = false;
            this.uceBetriebAuf.Location = new System.Drawing.Point(540, 140);
            this.uceBetriebAuf.Name = "uceBetriebAuf";
            this.uceBetriebAuf.Size = new System.Drawing.Size(190, 24);
            this.uceBetriebAuf.TabIndex = 9;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.rbArtikelKomp);
            this.groupBox2.Controls.Add(this.rbLieferantArtikel);
            this.groupBox2.Controls.Add(this.ucbLieferantArtikelKomp);
            this.groupBox2.Controls.Add(this.rbBelegeWG);
            this.groupBox2.Controls.Add(this.rbEingangLieferant);
            this.groupBox2.Location = new System.Drawing.Point(20, 185);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(300, 160);
            this.groupBox2.TabIndex = 10;
            this.groupBox2.Text = "Auswertung";
            // 
            // rbArtikelKomp
            // 
            this.rbArtikelKomp.Checked = true;
            this.rbArtikelKomp.AutoSize = true;
            this.rbArtikelKomp.Location = new System.Drawing.Point(12, 22);
            this.rbArtikelKomp.Name = "rbArtikelKomp";
            this.rbArtikelKomp.Size = new System.Drawing.Size(270, 22);
            this.rbArtikelKomp.TabIndex = 0;
            this.rbArtikelKomp.Text = "Artikelkomprimierung";
            // 
            // rbLieferantArtikel
            // 
            this.rbLieferantArtikel.AutoSize = true;
            this.rbLieferantArtikel.Location = new System.Drawing.Point(12, 48);
            this.rbLieferantArtikel.Name = "rbLieferantArtikel";
            this.rbLieferantArtikel.Size = new System.Drawing.Size(270, 22);
            this.rbLieferantArtikel.TabIndex = 1;
            this.rbLieferantArtikel.Text = "Lieferantenartikelliste";
            this.rbLieferantArtikel.CheckedChanged += new System.EventHandler(this.rbLieferantArtikel_CheckedChanged);
            // 
            // ucbLieferantArtikelKomp
            // 
            this.ucbLieferantArtikelKomp.Enabled = false;
            this.ucbLieferantArtikelKomp.Location = new System.Drawing.Point(32, 72);
            this.ucbLieferantArtikelKomp.Name = "ucbLieferantArtikelKomp";
            this.ucbLieferantArtikelKomp.Size = new System.Drawing.Size(250, 22);
            this.ucbLieferantArtikelKomp.TabIndex = 2;
            this.ucbLieferantArtikelKomp.Text = "Artikel komprimiert";
            // 
            // rbBelegeWG
            // 
            this.rbBelegeWG.AutoSize = true;
            this.rbBelegeWG.Location = new System.Drawing.Point(12, 98);
            this.rbBelegeWG.Name = "rbBelegeWG";
            this.rbBelegeWG.Size = new System.Drawing.Size(270, 22);
            this.rbBelegeWG.TabIndex = 3;
            this.rbBelegeWG.Text = "Belege je Warengruppe";
            // 
            // rbEingangLieferant
            // 
            this.rbEingangLieferant.AutoSize = true;
            this.rbEingangLieferant.Location = new System.Drawing.Point(12, 124);
            this.rbEingangLieferant.Name = "rbEingangLieferant";
            this.rbEingangLieferant.Size = new System.Drawing.Size(270, 22);
            this.rbEingangLieferant.TabIndex = 4;
            this.rbEingangLieferant.Text = "Wareneingänge je Lieferant";
            // 
            // groupBoxArtikelBez
            // 
            this.groupBoxArtikelBez.Controls.Add(this.rbArbezArtikelstamm);
            this.groupBoxArtikelBez.Controls.Add(this.rbArbezHist);
            this.groupBoxArtikelBez.Location = new System.Drawing.Point(340, 185);
            this.groupBoxArtikelBez.Name = "groupBoxArtikelBez";
            this.groupBoxArtikelBez.Size = new System.Drawing.Size(300, 80);
            this.groupBoxArtikelBez.TabIndex = 11;
            this.groupBoxArtikelBez.Text = "Artikelbezeichnung";
            // 
            // rbArbezArtikelstamm
            // 
            this.rbArbezArtikelstamm.Checked = true;
            this.rbArbezArtikelstamm.AutoSize = true;
            this.rbArbezArtikelstamm.Location = new System.Drawing.Point(12, 22);
            this.rbArbezArtikelstamm.Name = "rbArbezArtikelstamm";
            this.rbArbezArtikelstamm.Size = new System.Drawing.Size(270, 22);
            this.rbArbezArtikelstamm.TabIndex = 0;
            this.rbArbezArtikelstamm.Text = "aus dem Artikelstamm";
            // 
            // rbArbezHist
            // 
            this.rbArbezHist.AutoSize = true;
            this.rbArbezHist.Location = new System.Drawing.Point(12, 48);
            this.rbArbezHist.Name = "rbArbezHist";
            this.rbArbezHist.Size = new System.Drawing.Size(270, 22);
            this.rbArbezHist.TabIndex = 1;
            this.rbArbezHist.Text = "aus der Historie";
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Location = new System.Drawing.Point(20, 360);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(170, 22);
            this.ultraLabel8.TabIndex = 12;
            this.ultraLabel8.Text = "Lieferanten:";
            // 
            // tbLief
            // 
            this.tbLief.Location = new System.Drawing.Point(200, 358);
            this.tbLief.Name = "tbLief";
            this.tbLief.Size = new System.Drawing.Size(300, 24);
            this.tbLief.TabIndex = 13;
            this.tbLief.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbLief.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbLief.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.tbLief.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            // 
            // uDropDownBtnLief
            // 
            this.uDropDownBtnLief.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnLief.Location = new System.Drawing.Point(510, 358);
            this.uDropDownBtnLief.Name = "uDropDownBtnLief";
            this.uDropDownBtnLief.Size = new System.Drawing.Size(140, 24);
            this.uDropDownBtnLief.TabIndex = 14;
            this.uDropDownBtnLief.Text = "Lieferant";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Location = new System.Drawing.Point(660, 358);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(24, 24);
            this.pictureBox1.TabIndex = 15;
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(20, 390);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(170, 22);
            this.ultraLabel4.TabIndex = 16;
            this.ultraLabel4.Text = "Artikel:";
            // 
            // tbArtikel
            // 
            this.tbArtikel.Location = new System.Drawing.Point(200, 388);
            this.tbArtikel.Name = "tbArtikel";
            this.tbArtikel.Size = new System.Drawing.Size(300, 24);
            this.tbArtikel.TabIndex = 17;
            this.tbArtikel.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbArtikel.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbArtikel.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.tbArtikel.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            // 
            // uDropDownBtnArtikel
            // 
            this.uDropDownBtnArtikel.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnArtikel.Location = new System.Drawing.Point(510, 388);
            this.uDropDownBtnArtikel.Name = "uDropDownBtnArtikel";
            this.uDropDownBtnArtikel.Size = new System.Drawing.Size(140, 24);
            this.uDropDownBtnArtikel.TabIndex = 18;
            this.uDropDownBtnArtikel.Text = "Artikel";
            // 
            // pictureBox14
            // 
            this.pictureBox14.Location = new System.Drawing.Point(660, 388);
            this.pictureBox14.Name = "pictureBox14";
            this.pictureBox14.Size = new System.Drawing.Size(24, 24);
            this.pictureBox14.TabIndex = 19;
            // 
            // ultraLabel15
            // 
            this.ultraLabel15.Location = new System.Drawing.Point(20, 420);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(170, 22);
            this.ultraLabel15.TabIndex = 20;
            this.ultraLabel15.Text = "Artikel-Kennzeichen:";
            // 
            // tbArtikelKZ
            // 
            this.tbArtikelKZ.Location = new System.Drawing.Point(200, 418);
            this.tbArtikelKZ.Name = "tbArtikelKZ";
            this.tbArtikelKZ.Size = new System.Drawing.Size(300, 24);
            this.tbArtikelKZ.TabIndex = 21;
            this.tbArtikelKZ.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbArtikelKZ.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbArtikelKZ.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.tbArtikelKZ.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            // 
            // pictureBox17
            // 
            this.pictureBox17.Location = new System.Drawing.Point(660, 418);
            this.pictureBox17.Name = "pictureBox17";
            this.pictureBox17.Size = new System.Drawing.Size(24, 24);
            this.pictureBox17.TabIndex = 22;
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Location = new System.Drawing.Point(20, 450);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(170, 22);
            this.ultraLabel6.TabIndex = 23;
            this.ultraLabel6.Text = "Warengruppen:";
            // 
            // tbWG
            // 
            this.tbWG.Location = new System.Drawing.Point(200, 448);
            this.tbWG.Name = "tbWG";
            this.tbWG.Size = new System.Drawing.Size(300, 24);
            this.tbWG.TabIndex = 24;
            this.tbWG.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbWG.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbWG.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.tbWG.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            // 
            // uceWG
            // 
            this.uceWG.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceWG.Location = new System.Drawing.Point(510, 448);
            this.uceWG.Name = "uceWG";
            this.uceWG.Size = new System.Drawing.Size(140, 24);
            this.uceWG.TabIndex = 25;
            // 
            // pictureBox13
            // 
            this.pictureBox13.Location = new System.Drawing.Point(660, 448);
            this.pictureBox13.Name = "pictureBox13";
            this.pictureBox13.Size = new System.Drawing.Size(24, 24);
            this.pictureBox13.TabIndex = 26;
            // 
            // uDropDownBtnLager
            // 
            this.uDropDownBtnLager.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnLager.Location = new System.Drawing.Point(200, 480);
            this.uDropDownBtnLager.Name = "uDropDownBtnLager";
            this.uDropDownBtnLager.Size = new System.Drawing.Size(300, 24);
            this.uDropDownBtnLager.TabIndex = 27;
            this.uDropDownBtnLager.Text = "Lager";
            this.uDropDownBtnLager.ClosedUp += new System.EventHandler(this.uDropDownBtnLager_ClosedUp);
            // 
            // ucbLagerGrupp
            // 
            this.ucbLagerGrupp.Location = new System.Drawing.Point(510, 480);
            this.ucbLagerGrupp.Name = "ucbLagerGrupp";
            this.ucbLagerGrupp.Size = new System.Drawing.Size(250, 24);
            this.ucbLagerGrupp.TabIndex = 28;
            this.ucbLagerGrupp.Text = "gruppiert nach Lager";
            // 
            // ucbKarten
            // 
            this.ucbKarten.Location = new System.Drawing.Point(20, 510);
            this.ucbKarten.Name = "ucbKarten";
            this.ucbKarten.Size = new System.Drawing.Size(170, 24);
            this.ucbKarten.TabIndex = 29;
            this.ucbKarten.Text = "alle Karten";
            this.ucbKarten.CheckedChanged += new System.EventHandler(this.ucbKarten_CheckedChanged);
            // 
            // uDropDownBtnKarten
            // 
            this.uDropDownBtnKarten.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnKarten.Location = new System.Drawing.Point(200, 510);
            this.uDropDownBtnKarten.Name = "uDropDownBtnKarten";
            this.uDropDownBtnKarten.Size = new System.Drawing.Size(300, 24);
            this.uDropDownBtnKarten.TabIndex = 30;
            this.uDropDownBtnKarten.Text = "Karten";
            this.uDropDownBtnKarten.ClosedUp += new System.EventHandler(this.uDropDownBtnKarten_ClosedUp);
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(20, 542);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(170, 22);
            this.ultraLabel1.TabIndex = 31;
            this.ultraLabel1.Text = "Rechnungen:";
            // 
            // ucbRgOffen
            // 
            this.ucbRgOffen.Location = new System.Drawing.Point(200, 540);
            this.ucbRgOffen.Name = "ucbRgOffen";
            this.ucbRgOffen.Size = new System.Drawing.Size(150, 24);
            this.ucbRgOffen.TabIndex = 32;
            this.ucbRgOffen.Text = "offene";
            // 
            // ucbRgBezahlt
            // 
            this.ucbRgBezahlt.Location = new System.Drawing.Point(360, 540);
            this.ucbRgBezahlt.Name = "ucbRgBezahlt";
            this.ucbRgBezahlt.Size = new System.Drawing.Size(150, 24);
            this.ucbRgBezahlt.TabIndex = 33;
            this.ucbRgBezahlt.Text = "bezahlte";
            // 
            // uGroupBoxAusgabe
            // 
            this.uGroupBoxAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.uGroupBoxAusgabe.Controls.Add(this.btnAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.lblAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeBildschirm);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeDrucker);
            this.uGroupBoxAusgabe.Location = new System.Drawing.Point(335, 612);
            this.uGroupBoxAusgabe.Name = "uGroupBoxAusgabe";
            this.uGroupBoxAusgabe.Size = new System.Drawing.Size(452, 93);
            this.uGroupBoxAusgabe.TabIndex = 1;
            // 
            // btnAusgabe
            // 
            this.btnAusgabe.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAusgabe.Location = new System.Drawing.Point(218, 10);
            this.btnAusgabe.Name = "btnAusgabe";
            this.btnAusgabe.Size = new System.Drawing.Size(120, 47);
            this.btnAusgabe.TabIndex = 0;
            this.btnAusgabe.Text = "Ausgabe";
            this.btnAusgabe.Click += new System.EventHandler(this.btnAusgabe_Click);
            // 
            // lblAusgabe
            // 
            this.lblAusgabe.Location = new System.Drawing.Point(217, 66);
            this.lblAusgabe.Name = "lblAusgabe";
            this.lblAusgabe.Size = new System.Drawing.Size(219, 15);
            this.lblAusgabe.TabIndex = 1;
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.Checked = true;
            this.rbAusgabeBildschirm.AutoSize = true;
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(353, 9);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(90, 19);
            this.rbAusgabeBildschirm.TabIndex = 2;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.AutoSize = true;
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(353, 34);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(90, 19);
            this.rbAusgabeDrucker.TabIndex = 3;
            this.rbAusgabeDrucker.Text = "Drucker";
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSchliessen.Location = new System.Drawing.Point(864, 622);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(120, 53);
            this.btnSchliessen.TabIndex = 2;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // formTELDANIAstatistik
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1008, 717);
            this.Controls.Add(this.btnSchliessen);
            this.Controls.Add(this.uGroupBoxAusgabe);
            this.Controls.Add(this.panel1);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.Name = "formTELDANIAstatistik";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = " Wareneingang Statistik";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formTELDANIAstatistik_FormClosing);
            this.Load += new System.EventHandler(this.formTELDANIAstatistik_Load);
            this.Shown += new System.EventHandler(this.formTELDANIAstatistik_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).EndInit();
            this.uGroupBoxAusgabe.ResumeLayout(false);
            this.uGroupBoxAusgabe.PerformLayout();
            this.groupBoxArtikelBez.ResumeLayout(false);
            this.groupBoxArtikelBez.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).EndInit();
            this.uGroupBox1.ResumeLayout(false);
            this.uGroupBox1.PerformLayout();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerVon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerAuf)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceUmbuInternKomp)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBetriebVon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBetriebAuf)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWG)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
