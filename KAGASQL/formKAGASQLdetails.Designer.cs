namespace KAGASQL
{
    partial class formKAGASQLdetails
    {
        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung (die Felder stehen in
        /// formKAGASQLdetails.cs, Dispose in formKAGASQLdetails.Ereignisse.cs).
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearanceButton = new Infragistics.Win.Appearance();
            this.ultraLabel19 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbKurzbez = new XTextBox.XTextBox();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.uComboEditorAnrede = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.uComboEditorTitel = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.tbNachname = new System.Windows.Forms.TextBox();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.tbVorname = new System.Windows.Forms.TextBox();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.tbName2 = new System.Windows.Forms.TextBox();
            this.ultraLabel9 = new Infragistics.Win.Misc.UltraLabel();
            this.tbAdresse = new System.Windows.Forms.TextBox();
            this.ultraLabel11 = new Infragistics.Win.Misc.UltraLabel();
            this.tbPostfach = new System.Windows.Forms.TextBox();
            this.ultraLabel12 = new Infragistics.Win.Misc.UltraLabel();
            this.uComboEditorStaat = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbPLZ = new XTextBox.XTextBox();
            this.tbOrt = new System.Windows.Forms.TextBox();
            this.btnOrt = new System.Windows.Forms.Button();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.tbTelefon = new System.Windows.Forms.TextBox();
            this.ultraLabel14 = new Infragistics.Win.Misc.UltraLabel();
            this.tbFax = new System.Windows.Forms.TextBox();
            this.ultraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.tbEmail = new System.Windows.Forms.TextBox();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.tbKundenNr = new System.Windows.Forms.TextBox();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.tbUID = new System.Windows.Forms.TextBox();
            this.ultraLabel17 = new Infragistics.Win.Misc.UltraLabel();
            this.tbBemerkung = new System.Windows.Forms.TextBox();
            this.ultraLabel20 = new Infragistics.Win.Misc.UltraLabel();
            this.udtGebDatum = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ucbStammgast = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbGesperrt = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel27 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbKonto = new XTextBox.XTextBox();
            this.ultraLabel28 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbSammeltisch = new XTextBox.XTextBox();
            this.ultraLabel29 = new Infragistics.Win.Misc.UltraLabel();
            this.ulblBisherVerrechnet = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel30 = new Infragistics.Win.Misc.UltraLabel();
            this.ulblSaldoTisch = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel31 = new Infragistics.Win.Misc.UltraLabel();
            this.ulblSaldoSammeltisch = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel32 = new Infragistics.Win.Misc.UltraLabel();
            this.tbChipNr = new System.Windows.Forms.TextBox();
            this.btnOrdercard = new System.Windows.Forms.Button();
            this.btnChipdetails = new System.Windows.Forms.Button();
            this.ultraLabel33 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbChipAuf = new XTextBox.XTextBox();
            this.ultraLabel34 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbChipAb = new XTextBox.XTextBox();
            this.ultraLabel35 = new Infragistics.Win.Misc.UltraLabel();
            this.ulblChipSaldo = new Infragistics.Win.Misc.UltraLabel();
            this.uGroupBoxVerrechnungsdaten = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel13 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbPreisebene = new XTextBox.XTextBox();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbMwStEbene = new XTextBox.XTextBox();
            this.uGroupBoxPreisebene = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel36 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbAkontoAb = new XTextBox.XTextBox();
            this.ultraLabel37 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbAkontoRahmen = new XTextBox.XTextBox();
            this.uGroupBoxAkontierung = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRabBetrag = new XTextBox.XTextBox();
            this.ultraLabel21 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRabStandard = new XTextBox.XTextBox();
            this.ultraLabel22 = new Infragistics.Win.Misc.UltraLabel();
            this.uComboEditorWG1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.xtbRab1 = new XTextBox.XTextBox();
            this.uComboEditorWG2 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.xtbRab2 = new XTextBox.XTextBox();
            this.uComboEditorWG3 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.xtbRab3 = new XTextBox.XTextBox();
            this.uComboEditorWG4 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.xtbRab4 = new XTextBox.XTextBox();
            this.uComboEditorWG5 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.xtbRab5 = new XTextBox.XTextBox();
            this.uGroupBoxRabatt = new Infragistics.Win.Misc.UltraGroupBox();
            this.ulvMotive = new Infragistics.Win.UltraWinListView.UltraListView();
            this.uGroupBoxMotive = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel38 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTextEditor1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.ultraTabControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.lblGast = new Infragistics.Win.Misc.UltraLabel();
            this.ubtnZurueck = new Infragistics.Win.Misc.UltraButton();
            this.ubtnVor = new Infragistics.Win.Misc.UltraButton();
            this.ubtnNeu = new Infragistics.Win.Misc.UltraButton();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.uGroupBoxAusgabe = new Infragistics.Win.Misc.UltraGroupBox();
            this.ubtnAusgabe = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorAnrede)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorTitel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorStaat)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxVerrechnungsdaten)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxPreisebene)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAkontierung)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxRabatt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ulvMotive)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxMotive)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).BeginInit();
            this.uGroupBoxVerrechnungsdaten.SuspendLayout();
            this.uGroupBoxPreisebene.SuspendLayout();
            this.uGroupBoxAkontierung.SuspendLayout();
            this.uGroupBoxRabatt.SuspendLayout();
            this.uGroupBoxMotive.SuspendLayout();
            this.ultraTabPageControl1.SuspendLayout();
            this.ultraTabPageControl2.SuspendLayout();
            this.ultraTabControl1.SuspendLayout();
            this.uGroupBoxAusgabe.SuspendLayout();
            this.SuspendLayout();
            // 
            // appearanceButton
            // 
            appearanceButton.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearanceButton.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearanceButton.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearanceButton.BorderColor = System.Drawing.Color.White;
            appearanceButton.ForeColor = System.Drawing.Color.White;
            // 
            // ultraLabel19
            // 
            this.ultraLabel19.Location = new System.Drawing.Point(10, 12);
            this.ultraLabel19.Name = "ultraLabel19";
            this.ultraLabel19.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel19.TabIndex = 1;
            this.ultraLabel19.Text = "Kurzbez.";
            // 
            // xtbKurzbez
            // 
            this.xtbKurzbez.DigitsPredecimal = 1;
            this.xtbKurzbez.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbKurzbez.Location = new System.Drawing.Point(105, 10);
            this.xtbKurzbez.Name = "xtbKurzbez";
            this.xtbKurzbez.Size = new System.Drawing.Size(100, 22);
            this.xtbKurzbez.TabIndex = 2;
            this.xtbKurzbez.MaxLength = 8;
            this.xtbKurzbez.ShowGroupSeparator = false;
            this.xtbKurzbez.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.xtbKurzbez.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbKurzbez.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbKurzbez.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbKurzbez.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(10, 42);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel4.TabIndex = 3;
            this.ultraLabel4.Text = "Anrede";
            // 
            // uComboEditorAnrede
            // 
            this.uComboEditorAnrede.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorAnrede.Location = new System.Drawing.Point(105, 40);
            this.uComboEditorAnrede.Name = "uComboEditorAnrede";
            this.uComboEditorAnrede.Size = new System.Drawing.Size(220, 24);
            this.uComboEditorAnrede.TabIndex = 4;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Location = new System.Drawing.Point(10, 72);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel5.TabIndex = 5;
            this.ultraLabel5.Text = "Titel";
            // 
            // uComboEditorTitel
            // 
            this.uComboEditorTitel.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorTitel.Location = new System.Drawing.Point(105, 70);
            this.uComboEditorTitel.Name = "uComboEditorTitel";
            this.uComboEditorTitel.Size = new System.Drawing.Size(220, 24);
            this.uComboEditorTitel.TabIndex = 6;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(10, 102);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel1.TabIndex = 7;
            this.ultraLabel1.Text = "Nachname";
            // 
            // tbNachname
            // 
            this.tbNachname.Location = new System.Drawing.Point(105, 100);
            this.tbNachname.Name = "tbNachname";
            this.tbNachname.Size = new System.Drawing.Size(220, 22);
            this.tbNachname.TabIndex = 8;
            this.tbNachname.MaxLength = 60;
            this.tbNachname.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbNachname.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbNachname.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbNachname.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(10, 132);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel2.TabIndex = 9;
            this.ultraLabel2.Text = "Vorname";
            // 
            // tbVorname
            // 
            this.tbVorname.Location = new System.Drawing.Point(105, 130);
            this.tbVorname.Name = "tbVorname";
            this.tbVorname.Size = new System.Drawing.Size(220, 22);
            this.tbVorname.TabIndex = 10;
            this.tbVorname.MaxLength = 60;
            this.tbVorname.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbVorname.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbVorname.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbVorname.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.Location = new System.Drawing.Point(10, 162);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel7.TabIndex = 11;
            this.ultraLabel7.Text = "Name 2";
            // 
            // tbName2
            // 
            this.tbName2.Location = new System.Drawing.Point(105, 160);
            this.tbName2.Name = "tbName2";
            this.tbName2.Size = new System.Drawing.Size(220, 22);
            this.tbName2.TabIndex = 12;
            this.tbName2.MaxLength = 60;
            this.tbName2.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbName2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbName2.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbName2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel9
            // 
            this.ultraLabel9.Location = new System.Drawing.Point(10, 192);
            this.ultraLabel9.Name = "ultraLabel9";
            this.ultraLabel9.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel9.TabIndex = 13;
            this.ultraLabel9.Text = "Adresse";
            // 
            // tbAdresse
            // 
            this.tbAdresse.Location = new System.Drawing.Point(105, 190);
            this.tbAdresse.Name = "tbAdresse";
            this.tbAdresse.Size = new System.Drawing.Size(220, 22);
            this.tbAdresse.TabIndex = 14;
            this.tbAdresse.MaxLength = 60;
            this.tbAdresse.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbAdresse.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbAdresse.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbAdresse.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel11
            // 
            this.ultraLabel11.Location = new System.Drawing.Point(10, 222);
            this.ultraLabel11.Name = "ultraLabel11";
            this.ultraLabel11.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel11.TabIndex = 15;
            this.ultraLabel11.Text = "Postfach";
            // 
            // tbPostfach
            // 
            this.tbPostfach.Location = new System.Drawing.Point(105, 220);
            this.tbPostfach.Name = "tbPostfach";
            this.tbPostfach.Size = new System.Drawing.Size(220, 22);
            this.tbPostfach.TabIndex = 16;
            this.tbPostfach.MaxLength = 60;
            this.tbPostfach.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbPostfach.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbPostfach.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbPostfach.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel12
            // 
            this.ultraLabel12.Location = new System.Drawing.Point(10, 252);
            this.ultraLabel12.Name = "ultraLabel12";
            this.ultraLabel12.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel12.TabIndex = 17;
            this.ultraLabel12.Text = "Staat";
            // 
            // uComboEditorStaat
            // 
            this.uComboEditorStaat.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorStaat.Location = new System.Drawing.Point(105, 250);
            this.uComboEditorStaat.Name = "uComboEditorStaat";
            this.uComboEditorStaat.Size = new System.Drawing.Size(80, 24);
            this.uComboEditorStaat.TabIndex = 18;
            // 
            // ultraLabel15
            // 
            this.ultraLabel15.Location = new System.Drawing.Point(10, 282);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel15.TabIndex = 19;
            this.ultraLabel15.Text = "PLZ / Ort";
            // 
            // xtbPLZ
            // 
            this.xtbPLZ.DigitsPredecimal = 1;
            this.xtbPLZ.InsertMode = XTextBox.XTextBox.enumInsertMode.PreInsert;
            this.xtbPLZ.Location = new System.Drawing.Point(105, 280);
            this.xtbPLZ.Name = "xtbPLZ";
            this.xtbPLZ.Size = new System.Drawing.Size(60, 22);
            this.xtbPLZ.TabIndex = 20;
            this.xtbPLZ.MaxLength = 6;
            this.xtbPLZ.ShowGroupSeparator = false;
            this.xtbPLZ.DoubleClick += new System.EventHandler(this.btnOrt_Click);
            this.xtbPLZ.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbPLZ.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbPLZ.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbPLZ.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // tbOrt
            // 
            this.tbOrt.Location = new System.Drawing.Point(170, 280);
            this.tbOrt.Name = "tbOrt";
            this.tbOrt.Size = new System.Drawing.Size(125, 22);
            this.tbOrt.TabIndex = 21;
            this.tbOrt.MaxLength = 30;
            this.tbOrt.DoubleClick += new System.EventHandler(this.btnOrt_Click);
            this.tbOrt.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbOrt.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbOrt.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbOrt.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // btnOrt
            // 
            this.btnOrt.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnOrt.Location = new System.Drawing.Point(300, 279);
            this.btnOrt.Name = "btnOrt";
            this.btnOrt.Size = new System.Drawing.Size(25, 24);
            this.btnOrt.TabIndex = 22;
            this.btnOrt.Text = "...";
            this.btnOrt.Click += new System.EventHandler(this.btnOrt_Click);
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Location = new System.Drawing.Point(10, 312);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel8.TabIndex = 23;
            this.ultraLabel8.Text = "Telefon";
            // 
            // tbTelefon
            // 
            this.tbTelefon.Location = new System.Drawing.Point(105, 310);
            this.tbTelefon.Name = "tbTelefon";
            this.tbTelefon.Size = new System.Drawing.Size(160, 22);
            this.tbTelefon.TabIndex = 24;
            this.tbTelefon.MaxLength = 16;
            this.tbTelefon.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbTelefon.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbTelefon.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbTelefon.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel14
            // 
            this.ultraLabel14.Location = new System.Drawing.Point(10, 342);
            this.ultraLabel14.Name = "ultraLabel14";
            this.ultraLabel14.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel14.TabIndex = 25;
            this.ultraLabel14.Text = "Fax";
            // 
            // tbFax
            // 
            this.tbFax.Location = new System.Drawing.Point(105, 340);
            this.tbFax.Name = "tbFax";
            this.tbFax.Size = new System.Drawing.Size(160, 22);
            this.tbFax.TabIndex = 26;
            this.tbFax.MaxLength = 16;
            this.tbFax.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbFax.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbFax.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbFax.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel10
            // 
            this.ultraLabel10.Location = new System.Drawing.Point(10, 372);
            this.ultraLabel10.Name = "ultraLabel10";
            this.ultraLabel10.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel10.TabIndex = 27;
            this.ultraLabel10.Text = "E-Mail";
            // 
            // tbEmail
            // 
            this.tbEmail.Location = new System.Drawing.Point(105, 370);
            this.tbEmail.Name = "tbEmail";
            this.tbEmail.Size = new System.Drawing.Size(220, 22);
            this.tbEmail.TabIndex = 28;
            this.tbEmail.MaxLength = 50;
            this.tbEmail.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbEmail.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbEmail.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbEmail.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(10, 402);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel3.TabIndex = 29;
            this.ultraLabel3.Text = "Kunden-Nr.";
            // 
            // tbKundenNr
            // 
            this.tbKundenNr.Location = new System.Drawing.Point(105, 400);
            this.tbKundenNr.Name = "tbKundenNr";
            this.tbKundenNr.Size = new System.Drawing.Size(160, 22);
            this.tbKundenNr.TabIndex = 30;
            this.tbKundenNr.MaxLength = 20;
            this.tbKundenNr.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbKundenNr.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbKundenNr.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbKundenNr.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel16
            // 
            this.ultraLabel16.Location = new System.Drawing.Point(10, 432);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel16.TabIndex = 31;
            this.ultraLabel16.Text = "UID";
            // 
            // tbUID
            // 
            this.tbUID.Location = new System.Drawing.Point(105, 430);
            this.tbUID.Name = "tbUID";
            this.tbUID.Size = new System.Drawing.Size(160, 22);
            this.tbUID.TabIndex = 32;
            this.tbUID.MaxLength = 20;
            this.tbUID.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbUID.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbUID.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbUID.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel17
            // 
            this.ultraLabel17.Location = new System.Drawing.Point(10, 462);
            this.ultraLabel17.Name = "ultraLabel17";
            this.ultraLabel17.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel17.TabIndex = 33;
            this.ultraLabel17.Text = "Bemerkung";
            // 
            // tbBemerkung
            // 
            this.tbBemerkung.Location = new System.Drawing.Point(105, 460);
            this.tbBemerkung.Name = "tbBemerkung";
            this.tbBemerkung.Size = new System.Drawing.Size(220, 22);
            this.tbBemerkung.TabIndex = 34;
            this.tbBemerkung.MaxLength = 120;
            this.tbBemerkung.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbBemerkung.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbBemerkung.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbBemerkung.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel20
            // 
            this.ultraLabel20.Location = new System.Drawing.Point(10, 492);
            this.ultraLabel20.Name = "ultraLabel20";
            this.ultraLabel20.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel20.TabIndex = 35;
            this.ultraLabel20.Text = "Geburtsdatum";
            // 
            // udtGebDatum
            // 
            this.udtGebDatum.Location = new System.Drawing.Point(105, 490);
            this.udtGebDatum.Name = "udtGebDatum";
            this.udtGebDatum.Size = new System.Drawing.Size(160, 22);
            this.udtGebDatum.TabIndex = 36;
            this.udtGebDatum.Enter += new System.EventHandler(this.textBox_Enter);
            this.udtGebDatum.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.udtGebDatum.Leave += new System.EventHandler(this.textBox_Leave);
            this.udtGebDatum.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ucbStammgast
            // 
            this.ucbStammgast.Location = new System.Drawing.Point(105, 522);
            this.ucbStammgast.Name = "ucbStammgast";
            this.ucbStammgast.Size = new System.Drawing.Size(120, 22);
            this.ucbStammgast.TabIndex = 37;
            this.ucbStammgast.Text = "Stammgast";
            // 
            // ucbGesperrt
            // 
            this.ucbGesperrt.Location = new System.Drawing.Point(225, 522);
            this.ucbGesperrt.Name = "ucbGesperrt";
            this.ucbGesperrt.Size = new System.Drawing.Size(100, 22);
            this.ucbGesperrt.TabIndex = 38;
            this.ucbGesperrt.Text = "Gesperrt";
            // 
            // ultraLabel27
            // 
            this.ultraLabel27.Location = new System.Drawing.Point(10, 27);
            this.ultraLabel27.Name = "ultraLabel27";
            this.ultraLabel27.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel27.TabIndex = 39;
            this.ultraLabel27.Text = "Konto";
            // 
            // xtbKonto
            // 
            this.xtbKonto.DigitsPredecimal = 9;
            this.xtbKonto.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbKonto.Location = new System.Drawing.Point(130, 25);
            this.xtbKonto.Name = "xtbKonto";
            this.xtbKonto.Size = new System.Drawing.Size(100, 22);
            this.xtbKonto.TabIndex = 40;
            this.xtbKonto.ShowGroupSeparator = true;
            this.xtbKonto.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbKonto.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbKonto.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbKonto.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel28
            // 
            this.ultraLabel28.Location = new System.Drawing.Point(245, 27);
            this.ultraLabel28.Name = "ultraLabel28";
            this.ultraLabel28.Size = new System.Drawing.Size(130, 20);
            this.ultraLabel28.TabIndex = 41;
            this.ultraLabel28.Text = "Sammeltisch";
            // 
            // xtbSammeltisch
            // 
            this.xtbSammeltisch.DigitsPredecimal = 4;
            this.xtbSammeltisch.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbSammeltisch.Location = new System.Drawing.Point(375, 25);
            this.xtbSammeltisch.Name = "xtbSammeltisch";
            this.xtbSammeltisch.Size = new System.Drawing.Size(60, 22);
            this.xtbSammeltisch.TabIndex = 42;
            this.xtbSammeltisch.ShowGroupSeparator = true;
            this.xtbSammeltisch.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbSammeltisch.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbSammeltisch.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbSammeltisch.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel29
            // 
            this.ultraLabel29.Location = new System.Drawing.Point(10, 57);
            this.ultraLabel29.Name = "ultraLabel29";
            this.ultraLabel29.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel29.TabIndex = 43;
            this.ultraLabel29.Text = "Bisher verrechnet";
            // 
            // ulblBisherVerrechnet
            // 
            this.ulblBisherVerrechnet.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblBisherVerrechnet.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.ulblBisherVerrechnet.Location = new System.Drawing.Point(130, 55);
            this.ulblBisherVerrechnet.Name = "ulblBisherVerrechnet";
            this.ulblBisherVerrechnet.Size = new System.Drawing.Size(100, 22);
            this.ulblBisherVerrechnet.TabIndex = 44;
            // 
            // ultraLabel30
            // 
            this.ultraLabel30.Location = new System.Drawing.Point(10, 87);
            this.ultraLabel30.Name = "ultraLabel30";
            this.ultraLabel30.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel30.TabIndex = 45;
            this.ultraLabel30.Text = "Saldo Tisch";
            // 
            // ulblSaldoTisch
            // 
            this.ulblSaldoTisch.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblSaldoTisch.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.ulblSaldoTisch.Location = new System.Drawing.Point(130, 85);
            this.ulblSaldoTisch.Name = "ulblSaldoTisch";
            this.ulblSaldoTisch.Size = new System.Drawing.Size(100, 22);
            this.ulblSaldoTisch.TabIndex = 46;
            // 
            // ultraLabel31
            // 
            this.ultraLabel31.Location = new System.Drawing.Point(245, 87);
            this.ultraLabel31.Name = "ultraLabel31";
            this.ultraLabel31.Size = new System.Drawing.Size(130, 20);
            this.ultraLabel31.TabIndex = 47;
            this.ultraLabel31.Text = "Saldo Sammeltisch";
            // 
            // ulblSaldoSammeltisch
            // 
            this.ulblSaldoSammeltisch.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblSaldoSammeltisch.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.ulblSaldoSammeltisch.Location = new System.Drawing.Point(375, 85);
            this.ulblSaldoSammeltisch.Name = "ulblSaldoSammeltisch";
            this.ulblSaldoSammeltisch.Size = new System.Drawing.Size(100, 22);
            this.ulblSaldoSammeltisch.TabIndex = 48;
            // 
            // ultraLabel32
            // 
            this.ultraLabel32.Location = new System.Drawing.Point(10, 117);
            this.ultraLabel32.Name = "ultraLabel32";
            this.ultraLabel32.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel32.TabIndex = 49;
            this.ultraLabel32.Text = "Chip-Nr.";
            // 
            // tbChipNr
            // 
            this.tbChipNr.Location = new System.Drawing.Point(130, 115);
            this.tbChipNr.Name = "tbChipNr";
            this.tbChipNr.Size = new System.Drawing.Size(130, 22);
            this.tbChipNr.TabIndex = 50;
            this.tbChipNr.MaxLength = 15;
            this.tbChipNr.Enter += new System.EventHandler(this.textBox_Enter);
            this.tbChipNr.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.tbChipNr.Leave += new System.EventHandler(this.textBox_Leave);
            this.tbChipNr.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // btnOrdercard
            // 
            this.btnOrdercard.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnOrdercard.Location = new System.Drawing.Point(270, 114);
            this.btnOrdercard.Name = "btnOrdercard";
            this.btnOrdercard.Size = new System.Drawing.Size(100, 24);
            this.btnOrdercard.TabIndex = 51;
            this.btnOrdercard.Text = "Ordercard";
            this.btnOrdercard.Click += new System.EventHandler(this.btnOrdercard_Click);
            // 
            // btnChipdetails
            // 
            this.btnChipdetails.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnChipdetails.Location = new System.Drawing.Point(375, 114);
            this.btnChipdetails.Name = "btnChipdetails";
            this.btnChipdetails.Size = new System.Drawing.Size(100, 24);
            this.btnChipdetails.TabIndex = 52;
            this.btnChipdetails.Text = "Chipdetails";
            this.btnChipdetails.Click += new System.EventHandler(this.btnChipdetails_Click);
            // 
            // ultraLabel33
            // 
            this.ultraLabel33.Location = new System.Drawing.Point(10, 147);
            this.ultraLabel33.Name = "ultraLabel33";
            this.ultraLabel33.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel33.TabIndex = 53;
            this.ultraLabel33.Text = "Chip auf";
            // 
            // xtbChipAuf
            // 
            this.xtbChipAuf.DigitsDecimal = 2;
            this.xtbChipAuf.DigitsPredecimal = 7;
            this.xtbChipAuf.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbChipAuf.Location = new System.Drawing.Point(130, 145);
            this.xtbChipAuf.Name = "xtbChipAuf";
            this.xtbChipAuf.Size = new System.Drawing.Size(100, 22);
            this.xtbChipAuf.TabIndex = 54;
            this.xtbChipAuf.ShowGroupSeparator = true;
            this.xtbChipAuf.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbChipAuf.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbChipAuf.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbChipAuf.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel34
            // 
            this.ultraLabel34.Location = new System.Drawing.Point(245, 147);
            this.ultraLabel34.Name = "ultraLabel34";
            this.ultraLabel34.Size = new System.Drawing.Size(130, 20);
            this.ultraLabel34.TabIndex = 55;
            this.ultraLabel34.Text = "Chip ab";
            // 
            // xtbChipAb
            // 
            this.xtbChipAb.DigitsDecimal = 2;
            this.xtbChipAb.DigitsPredecimal = 7;
            this.xtbChipAb.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbChipAb.Location = new System.Drawing.Point(375, 145);
            this.xtbChipAb.Name = "xtbChipAb";
            this.xtbChipAb.Size = new System.Drawing.Size(100, 22);
            this.xtbChipAb.TabIndex = 56;
            this.xtbChipAb.ShowGroupSeparator = true;
            this.xtbChipAb.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbChipAb.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbChipAb.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbChipAb.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel35
            // 
            this.ultraLabel35.Location = new System.Drawing.Point(10, 177);
            this.ultraLabel35.Name = "ultraLabel35";
            this.ultraLabel35.Size = new System.Drawing.Size(120, 20);
            this.ultraLabel35.TabIndex = 57;
            this.ultraLabel35.Text = "Chip-Saldo";
            // 
            // ulblChipSaldo
            // 
            this.ulblChipSaldo.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblChipSaldo.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.ulblChipSaldo.Location = new System.Drawing.Point(130, 175);
            this.ulblChipSaldo.Name = "ulblChipSaldo";
            this.ulblChipSaldo.Size = new System.Drawing.Size(100, 22);
            this.ulblChipSaldo.TabIndex = 58;
            // 
            // uGroupBoxVerrechnungsdaten
            // 
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel27);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.xtbKonto);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel28);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.xtbSammeltisch);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel29);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ulblBisherVerrechnet);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel30);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ulblSaldoTisch);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel31);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ulblSaldoSammeltisch);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel32);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.tbChipNr);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.btnOrdercard);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.btnChipdetails);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel33);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.xtbChipAuf);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel34);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.xtbChipAb);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ultraLabel35);
            this.uGroupBoxVerrechnungsdaten.Controls.Add(this.ulblChipSaldo);
            this.uGroupBoxVerrechnungsdaten.Location = new System.Drawing.Point(340, 5);
            this.uGroupBoxVerrechnungsdaten.Name = "uGroupBoxVerrechnungsdaten";
            this.uGroupBoxVerrechnungsdaten.Size = new System.Drawing.Size(490, 205);
            this.uGroupBoxVerrechnungsdaten.TabIndex = 59;
            this.uGroupBoxVerrechnungsdaten.Text = "Verrechnungsdaten";
            // 
            // ultraLabel13
            // 
            this.ultraLabel13.Location = new System.Drawing.Point(10, 27);
            this.ultraLabel13.Name = "ultraLabel13";
            this.ultraLabel13.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel13.TabIndex = 60;
            this.ultraLabel13.Text = "Preisebene";
            // 
            // xtbPreisebene
            // 
            this.xtbPreisebene.DigitsPredecimal = 1;
            this.xtbPreisebene.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreisebene.Location = new System.Drawing.Point(130, 25);
            this.xtbPreisebene.Name = "xtbPreisebene";
            this.xtbPreisebene.Size = new System.Drawing.Size(40, 22);
            this.xtbPreisebene.TabIndex = 61;
            this.xtbPreisebene.ShowGroupSeparator = true;
            this.xtbPreisebene.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbPreisebene.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbPreisebene.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbPreisebene.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Location = new System.Drawing.Point(10, 57);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel6.TabIndex = 62;
            this.ultraLabel6.Text = "MwSt-Ebene";
            // 
            // xtbMwStEbene
            // 
            this.xtbMwStEbene.DigitsPredecimal = 1;
            this.xtbMwStEbene.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbMwStEbene.Location = new System.Drawing.Point(130, 55);
            this.xtbMwStEbene.Name = "xtbMwStEbene";
            this.xtbMwStEbene.Size = new System.Drawing.Size(40, 22);
            this.xtbMwStEbene.TabIndex = 63;
            this.xtbMwStEbene.ShowGroupSeparator = true;
            this.xtbMwStEbene.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbMwStEbene.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbMwStEbene.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbMwStEbene.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uGroupBoxPreisebene
            // 
            this.uGroupBoxPreisebene.Controls.Add(this.ultraLabel13);
            this.uGroupBoxPreisebene.Controls.Add(this.xtbPreisebene);
            this.uGroupBoxPreisebene.Controls.Add(this.ultraLabel6);
            this.uGroupBoxPreisebene.Controls.Add(this.xtbMwStEbene);
            this.uGroupBoxPreisebene.Location = new System.Drawing.Point(340, 215);
            this.uGroupBoxPreisebene.Name = "uGroupBoxPreisebene";
            this.uGroupBoxPreisebene.Size = new System.Drawing.Size(240, 90);
            this.uGroupBoxPreisebene.TabIndex = 64;
            this.uGroupBoxPreisebene.Text = "Preisebene";
            // 
            // ultraLabel36
            // 
            this.ultraLabel36.Location = new System.Drawing.Point(10, 27);
            this.ultraLabel36.Name = "ultraLabel36";
            this.ultraLabel36.Size = new System.Drawing.Size(90, 20);
            this.ultraLabel36.TabIndex = 65;
            this.ultraLabel36.Text = "Akonto ab";
            // 
            // xtbAkontoAb
            // 
            this.xtbAkontoAb.DigitsDecimal = 2;
            this.xtbAkontoAb.DigitsPredecimal = 7;
            this.xtbAkontoAb.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbAkontoAb.Location = new System.Drawing.Point(100, 25);
            this.xtbAkontoAb.Name = "xtbAkontoAb";
            this.xtbAkontoAb.Size = new System.Drawing.Size(90, 22);
            this.xtbAkontoAb.TabIndex = 66;
            this.xtbAkontoAb.ShowGroupSeparator = true;
            this.xtbAkontoAb.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbAkontoAb.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbAkontoAb.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbAkontoAb.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel37
            // 
            this.ultraLabel37.Location = new System.Drawing.Point(10, 57);
            this.ultraLabel37.Name = "ultraLabel37";
            this.ultraLabel37.Size = new System.Drawing.Size(90, 20);
            this.ultraLabel37.TabIndex = 67;
            this.ultraLabel37.Text = "Rahmen";
            // 
            // xtbAkontoRahmen
            // 
            this.xtbAkontoRahmen.DigitsDecimal = 2;
            this.xtbAkontoRahmen.DigitsPredecimal = 7;
            this.xtbAkontoRahmen.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbAkontoRahmen.Location = new System.Drawing.Point(100, 55);
            this.xtbAkontoRahmen.Name = "xtbAkontoRahmen";
            this.xtbAkontoRahmen.Size = new System.Drawing.Size(90, 22);
            this.xtbAkontoRahmen.TabIndex = 68;
            this.xtbAkontoRahmen.ShowGroupSeparator = true;
            this.xtbAkontoRahmen.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbAkontoRahmen.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbAkontoRahmen.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbAkontoRahmen.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uGroupBoxAkontierung
            // 
            this.uGroupBoxAkontierung.Controls.Add(this.ultraLabel36);
            this.uGroupBoxAkontierung.Controls.Add(this.xtbAkontoAb);
            this.uGroupBoxAkontierung.Controls.Add(this.ultraLabel37);
            this.uGroupBoxAkontierung.Controls.Add(this.xtbAkontoRahmen);
            this.uGroupBoxAkontierung.Location = new System.Drawing.Point(590, 215);
            this.uGroupBoxAkontierung.Name = "uGroupBoxAkontierung";
            this.uGroupBoxAkontierung.Size = new System.Drawing.Size(240, 90);
            this.uGroupBoxAkontierung.TabIndex = 69;
            this.uGroupBoxAkontierung.Text = "Akontierung";
            // 
            // ultraLabel18
            // 
            this.ultraLabel18.Location = new System.Drawing.Point(10, 27);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(130, 20);
            this.ultraLabel18.TabIndex = 70;
            this.ultraLabel18.Text = "Rabatt-Betrag";
            // 
            // xtbRabBetrag
            // 
            this.xtbRabBetrag.DigitsDecimal = 2;
            this.xtbRabBetrag.DigitsPredecimal = 7;
            this.xtbRabBetrag.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRabBetrag.Location = new System.Drawing.Point(140, 25);
            this.xtbRabBetrag.Name = "xtbRabBetrag";
            this.xtbRabBetrag.Size = new System.Drawing.Size(90, 22);
            this.xtbRabBetrag.TabIndex = 71;
            this.xtbRabBetrag.ShowGroupSeparator = true;
            this.xtbRabBetrag.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRabBetrag.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRabBetrag.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRabBetrag.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel21
            // 
            this.ultraLabel21.Location = new System.Drawing.Point(10, 57);
            this.ultraLabel21.Name = "ultraLabel21";
            this.ultraLabel21.Size = new System.Drawing.Size(130, 20);
            this.ultraLabel21.TabIndex = 72;
            this.ultraLabel21.Text = "Standard-Rabatt %";
            // 
            // xtbRabStandard
            // 
            this.xtbRabStandard.DigitsPredecimal = 2;
            this.xtbRabStandard.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRabStandard.Location = new System.Drawing.Point(140, 55);
            this.xtbRabStandard.Name = "xtbRabStandard";
            this.xtbRabStandard.Size = new System.Drawing.Size(40, 22);
            this.xtbRabStandard.TabIndex = 73;
            this.xtbRabStandard.ShowGroupSeparator = true;
            this.xtbRabStandard.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRabStandard.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRabStandard.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRabStandard.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // ultraLabel22
            // 
            this.ultraLabel22.Location = new System.Drawing.Point(10, 87);
            this.ultraLabel22.Name = "ultraLabel22";
            this.ultraLabel22.Size = new System.Drawing.Size(220, 20);
            this.ultraLabel22.TabIndex = 74;
            this.ultraLabel22.Text = "Warengruppe / Rabatt %";
            // 
            // uComboEditorWG1
            // 
            this.uComboEditorWG1.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorWG1.Location = new System.Drawing.Point(10, 113);
            this.uComboEditorWG1.Name = "uComboEditorWG1";
            this.uComboEditorWG1.Size = new System.Drawing.Size(170, 24);
            this.uComboEditorWG1.TabIndex = 75;
            // 
            // xtbRab1
            // 
            this.xtbRab1.DigitsPredecimal = 2;
            this.xtbRab1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRab1.Location = new System.Drawing.Point(185, 113);
            this.xtbRab1.Name = "xtbRab1";
            this.xtbRab1.Size = new System.Drawing.Size(40, 22);
            this.xtbRab1.TabIndex = 76;
            this.xtbRab1.ShowGroupSeparator = true;
            this.xtbRab1.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRab1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRab1.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRab1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uComboEditorWG2
            // 
            this.uComboEditorWG2.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorWG2.Location = new System.Drawing.Point(10, 141);
            this.uComboEditorWG2.Name = "uComboEditorWG2";
            this.uComboEditorWG2.Size = new System.Drawing.Size(170, 24);
            this.uComboEditorWG2.TabIndex = 77;
            // 
            // xtbRab2
            // 
            this.xtbRab2.DigitsPredecimal = 2;
            this.xtbRab2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRab2.Location = new System.Drawing.Point(185, 141);
            this.xtbRab2.Name = "xtbRab2";
            this.xtbRab2.Size = new System.Drawing.Size(40, 22);
            this.xtbRab2.TabIndex = 78;
            this.xtbRab2.ShowGroupSeparator = true;
            this.xtbRab2.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRab2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRab2.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRab2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uComboEditorWG3
            // 
            this.uComboEditorWG3.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorWG3.Location = new System.Drawing.Point(10, 169);
            this.uComboEditorWG3.Name = "uComboEditorWG3";
            this.uComboEditorWG3.Size = new System.Drawing.Size(170, 24);
            this.uComboEditorWG3.TabIndex = 79;
            // 
            // xtbRab3
            // 
            this.xtbRab3.DigitsPredecimal = 2;
            this.xtbRab3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRab3.Location = new System.Drawing.Point(185, 169);
            this.xtbRab3.Name = "xtbRab3";
            this.xtbRab3.Size = new System.Drawing.Size(40, 22);
            this.xtbRab3.TabIndex = 80;
            this.xtbRab3.ShowGroupSeparator = true;
            this.xtbRab3.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRab3.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRab3.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRab3.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uComboEditorWG4
            // 
            this.uComboEditorWG4.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorWG4.Location = new System.Drawing.Point(10, 197);
            this.uComboEditorWG4.Name = "uComboEditorWG4";
            this.uComboEditorWG4.Size = new System.Drawing.Size(170, 24);
            this.uComboEditorWG4.TabIndex = 81;
            // 
            // xtbRab4
            // 
            this.xtbRab4.DigitsPredecimal = 2;
            this.xtbRab4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRab4.Location = new System.Drawing.Point(185, 197);
            this.xtbRab4.Name = "xtbRab4";
            this.xtbRab4.Size = new System.Drawing.Size(40, 22);
            this.xtbRab4.TabIndex = 82;
            this.xtbRab4.ShowGroupSeparator = true;
            this.xtbRab4.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRab4.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRab4.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRab4.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uComboEditorWG5
            // 
            this.uComboEditorWG5.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorWG5.Location = new System.Drawing.Point(10, 225);
            this.uComboEditorWG5.Name = "uComboEditorWG5";
            this.uComboEditorWG5.Size = new System.Drawing.Size(170, 24);
            this.uComboEditorWG5.TabIndex = 83;
            // 
            // xtbRab5
            // 
            this.xtbRab5.DigitsPredecimal = 2;
            this.xtbRab5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRab5.Location = new System.Drawing.Point(185, 225);
            this.xtbRab5.Name = "xtbRab5";
            this.xtbRab5.Size = new System.Drawing.Size(40, 22);
            this.xtbRab5.TabIndex = 84;
            this.xtbRab5.ShowGroupSeparator = true;
            this.xtbRab5.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbRab5.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbRab5.Leave += new System.EventHandler(this.textBox_Leave);
            this.xtbRab5.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            // 
            // uGroupBoxRabatt
            // 
            this.uGroupBoxRabatt.Controls.Add(this.ultraLabel18);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRabBetrag);
            this.uGroupBoxRabatt.Controls.Add(this.ultraLabel21);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRabStandard);
            this.uGroupBoxRabatt.Controls.Add(this.ultraLabel22);
            this.uGroupBoxRabatt.Controls.Add(this.uComboEditorWG1);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRab1);
            this.uGroupBoxRabatt.Controls.Add(this.uComboEditorWG2);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRab2);
            this.uGroupBoxRabatt.Controls.Add(this.uComboEditorWG3);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRab3);
            this.uGroupBoxRabatt.Controls.Add(this.uComboEditorWG4);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRab4);
            this.uGroupBoxRabatt.Controls.Add(this.uComboEditorWG5);
            this.uGroupBoxRabatt.Controls.Add(this.xtbRab5);
            this.uGroupBoxRabatt.Location = new System.Drawing.Point(340, 310);
            this.uGroupBoxRabatt.Name = "uGroupBoxRabatt";
            this.uGroupBoxRabatt.Size = new System.Drawing.Size(240, 255);
            this.uGroupBoxRabatt.TabIndex = 85;
            this.uGroupBoxRabatt.Text = "Rabatt";
            // 
            // ulvMotive
            // 
            this.ulvMotive.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulvMotive.Location = new System.Drawing.Point(10, 22);
            this.ulvMotive.Name = "ulvMotive";
            this.ulvMotive.Size = new System.Drawing.Size(220, 220);
            this.ulvMotive.TabIndex = 86;
            this.ulvMotive.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
            this.ulvMotive.ViewSettingsList.MultiColumn = false;
            this.ulvMotive.ItemActivating += new Infragistics.Win.UltraWinListView.ItemActivatingEventHandler(this.ulvMotive_ItemActivating);
            this.ulvMotive.Leave += new System.EventHandler(this.ulvMotive_Leave);
            // 
            // uGroupBoxMotive
            // 
            this.uGroupBoxMotive.Controls.Add(this.ulvMotive);
            this.uGroupBoxMotive.Location = new System.Drawing.Point(590, 310);
            this.uGroupBoxMotive.Name = "uGroupBoxMotive";
            this.uGroupBoxMotive.Size = new System.Drawing.Size(240, 255);
            this.uGroupBoxMotive.TabIndex = 87;
            this.uGroupBoxMotive.Text = "Motive";
            // 
            // ultraLabel38
            // 
            this.ultraLabel38.Location = new System.Drawing.Point(10, 12);
            this.ultraLabel38.Name = "ultraLabel38";
            this.ultraLabel38.Size = new System.Drawing.Size(200, 20);
            this.ultraLabel38.TabIndex = 88;
            this.ultraLabel38.Text = "Bemerkung";
            // 
            // ultraTextEditor1
            // 
            this.ultraTextEditor1.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.ultraTextEditor1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraTextEditor1.Multiline = true;
            this.ultraTextEditor1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.ultraTextEditor1.Location = new System.Drawing.Point(10, 40);
            this.ultraTextEditor1.Name = "ultraTextEditor1";
            this.ultraTextEditor1.Size = new System.Drawing.Size(820, 520);
            this.ultraTextEditor1.TabIndex = 89;
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel19);
            this.ultraTabPageControl1.Controls.Add(this.xtbKurzbez);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel4);
            this.ultraTabPageControl1.Controls.Add(this.uComboEditorAnrede);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel5);
            this.ultraTabPageControl1.Controls.Add(this.uComboEditorTitel);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel1);
            this.ultraTabPageControl1.Controls.Add(this.tbNachname);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel2);
            this.ultraTabPageControl1.Controls.Add(this.tbVorname);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel7);
            this.ultraTabPageControl1.Controls.Add(this.tbName2);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel9);
            this.ultraTabPageControl1.Controls.Add(this.tbAdresse);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel11);
            this.ultraTabPageControl1.Controls.Add(this.tbPostfach);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel12);
            this.ultraTabPageControl1.Controls.Add(this.uComboEditorStaat);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel15);
            this.ultraTabPageControl1.Controls.Add(this.xtbPLZ);
            this.ultraTabPageControl1.Controls.Add(this.tbOrt);
            this.ultraTabPageControl1.Controls.Add(this.btnOrt);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel8);
            this.ultraTabPageControl1.Controls.Add(this.tbTelefon);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel14);
            this.ultraTabPageControl1.Controls.Add(this.tbFax);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel10);
            this.ultraTabPageControl1.Controls.Add(this.tbEmail);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel3);
            this.ultraTabPageControl1.Controls.Add(this.tbKundenNr);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel16);
            this.ultraTabPageControl1.Controls.Add(this.tbUID);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel17);
            this.ultraTabPageControl1.Controls.Add(this.tbBemerkung);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel20);
            this.ultraTabPageControl1.Controls.Add(this.udtGebDatum);
            this.ultraTabPageControl1.Controls.Add(this.ucbStammgast);
            this.ultraTabPageControl1.Controls.Add(this.ucbGesperrt);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxVerrechnungsdaten);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxPreisebene);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxAkontierung);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxRabatt);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxMotive);
            this.ultraTabPageControl1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            this.ultraTabPageControl1.Text = "Stammdaten";
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.ultraLabel38);
            this.ultraTabPageControl2.Controls.Add(this.ultraTextEditor1);
            this.ultraTabPageControl2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            this.ultraTabPageControl2.Text = "Bemerkung";
            // 
            // ultraTabSharedControlsPage1
            // 
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            // 
            // ultraTabControl1
            // 
            this.ultraTabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl1);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl2);
            this.ultraTabControl1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraTabControl1.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.ultraTabControl1.Location = new System.Drawing.Point(12, 12);
            this.ultraTabControl1.Name = "ultraTabControl1";
            this.ultraTabControl1.Size = new System.Drawing.Size(850, 600);
            this.ultraTabControl1.TabIndex = 90;
            this.ultraTabControl1.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventHandler(this.ultraTabControl1_SelectedTabChanged);
            // 
            // lblGast
            // 
            this.lblGast.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this.lblGast.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGast.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.lblGast.Location = new System.Drawing.Point(12, 620);
            this.lblGast.Name = "lblGast";
            this.lblGast.Size = new System.Drawing.Size(300, 22);
            this.lblGast.TabIndex = 91;
            // 
            // ubtnZurueck
            // 
            this.ubtnZurueck.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this.ubtnZurueck.Appearance = appearanceButton;
            this.ubtnZurueck.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnZurueck.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnZurueck.Location = new System.Drawing.Point(12, 650);
            this.ubtnZurueck.Name = "ubtnZurueck";
            this.ubtnZurueck.Size = new System.Drawing.Size(50, 40);
            this.ubtnZurueck.TabIndex = 92;
            this.ubtnZurueck.Text = "<";
            this.ubtnZurueck.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnZurueck.Click += new System.EventHandler(this.ubtnZurueck_Click);
            // 
            // ubtnVor
            // 
            this.ubtnVor.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this.ubtnVor.Appearance = appearanceButton;
            this.ubtnVor.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnVor.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnVor.Location = new System.Drawing.Point(68, 650);
            this.ubtnVor.Name = "ubtnVor";
            this.ubtnVor.Size = new System.Drawing.Size(50, 40);
            this.ubtnVor.TabIndex = 93;
            this.ubtnVor.Text = ">";
            this.ubtnVor.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnVor.Click += new System.EventHandler(this.ubtnVor_Click);
            // 
            // ubtnNeu
            // 
            this.ubtnNeu.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this.ubtnNeu.Appearance = appearanceButton;
            this.ubtnNeu.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnNeu.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnNeu.Location = new System.Drawing.Point(130, 650);
            this.ubtnNeu.Name = "ubtnNeu";
            this.ubtnNeu.Size = new System.Drawing.Size(100, 40);
            this.ubtnNeu.TabIndex = 94;
            this.ubtnNeu.Text = "Neu";
            this.ubtnNeu.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnNeu.Click += new System.EventHandler(this.ubtnNeu_Click);
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.Checked = true;
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(10, 18);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(100, 20);
            this.rbAusgabeBildschirm.TabIndex = 95;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(110, 18);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(90, 20);
            this.rbAusgabeDrucker.TabIndex = 96;
            this.rbAusgabeDrucker.Text = "Drucker";
            // 
            // uGroupBoxAusgabe
            // 
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeBildschirm);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeDrucker);
            this.uGroupBoxAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this.uGroupBoxAusgabe.Location = new System.Drawing.Point(240, 640);
            this.uGroupBoxAusgabe.Name = "uGroupBoxAusgabe";
            this.uGroupBoxAusgabe.Size = new System.Drawing.Size(210, 50);
            this.uGroupBoxAusgabe.TabIndex = 97;
            this.uGroupBoxAusgabe.Text = "Ausgabe";
            // 
            // ubtnAusgabe
            // 
            this.ubtnAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this.ubtnAusgabe.Appearance = appearanceButton;
            this.ubtnAusgabe.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnAusgabe.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAusgabe.Location = new System.Drawing.Point(456, 650);
            this.ubtnAusgabe.Name = "ubtnAusgabe";
            this.ubtnAusgabe.Size = new System.Drawing.Size(100, 40);
            this.ubtnAusgabe.TabIndex = 98;
            this.ubtnAusgabe.Text = "Ausgabe";
            this.ubtnAusgabe.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnAusgabe.Click += new System.EventHandler(this.uBtnAusgabe_Click);
            // 
            // uBtnSpeichern
            // 
            this.uBtnSpeichern.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.uBtnSpeichern.Appearance = appearanceButton;
            this.uBtnSpeichern.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSpeichern.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSpeichern.Location = new System.Drawing.Point(564, 644);
            this.uBtnSpeichern.Name = "uBtnSpeichern";
            this.uBtnSpeichern.Size = new System.Drawing.Size(146, 53);
            this.uBtnSpeichern.TabIndex = 99;
            this.uBtnSpeichern.Text = "Speichern";
            this.uBtnSpeichern.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSpeichern.Click += new System.EventHandler(this.uBtnSpeichern_Click);
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.uBtnSchliessen.Appearance = appearanceButton;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSchliessen.Location = new System.Drawing.Point(716, 644);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(146, 53);
            this.uBtnSchliessen.TabIndex = 100;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // formKAGASQLdetails
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(874, 705);
            this.Controls.Add(this.ultraTabControl1);
            this.Controls.Add(this.lblGast);
            this.Controls.Add(this.ubtnZurueck);
            this.Controls.Add(this.ubtnVor);
            this.Controls.Add(this.ubtnNeu);
            this.Controls.Add(this.uGroupBoxAusgabe);
            this.Controls.Add(this.ubtnAusgabe);
            this.Controls.Add(this.uBtnSpeichern);
            this.Controls.Add(this.uBtnSchliessen);
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(890, 744);
            this.Name = "formKAGASQLdetails";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Gästekartei";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formKAGASQLdetails_FormClosing);
            this.Load += new System.EventHandler(this.formKAGASQLdetails_Load);
            this.Shown += new System.EventHandler(this.formKAGASQLdetails_Shown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.formKAGASQLdetails_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorAnrede)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorTitel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorStaat)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxVerrechnungsdaten)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxPreisebene)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAkontierung)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorWG5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxRabatt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ulvMotive)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxMotive)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).EndInit();
            this.uGroupBoxVerrechnungsdaten.ResumeLayout(false);
            this.uGroupBoxVerrechnungsdaten.PerformLayout();
            this.uGroupBoxPreisebene.ResumeLayout(false);
            this.uGroupBoxPreisebene.PerformLayout();
            this.uGroupBoxAkontierung.ResumeLayout(false);
            this.uGroupBoxAkontierung.PerformLayout();
            this.uGroupBoxRabatt.ResumeLayout(false);
            this.uGroupBoxRabatt.PerformLayout();
            this.uGroupBoxMotive.ResumeLayout(false);
            this.uGroupBoxMotive.PerformLayout();
            this.ultraTabPageControl1.ResumeLayout(false);
            this.ultraTabPageControl1.PerformLayout();
            this.ultraTabPageControl2.ResumeLayout(false);
            this.ultraTabPageControl2.PerformLayout();
            this.ultraTabControl1.ResumeLayout(false);
            this.ultraTabControl1.PerformLayout();
            this.uGroupBoxAusgabe.ResumeLayout(false);
            this.uGroupBoxAusgabe.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
