namespace KAWEBVSQL
{
    partial class formKAWEBVSQL
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.ulblSollbestandUeberschreiten = new Infragistics.Win.Misc.UltraLabel();
            this.ulblSollbestandUeberschreiten2 = new Infragistics.Win.Misc.UltraLabel();
            this.ulbl99 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.cbVKPreis = new System.Windows.Forms.CheckBox();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.cbBestMindSoll = new System.Windows.Forms.CheckBox();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.cbArtikelBezLang = new System.Windows.Forms.CheckBox();
            this.cbLiefAlleGrupp = new System.Windows.Forms.CheckBox();
            this.cbGebindeAufrunden = new System.Windows.Forms.CheckBox();
            this.rbLiefAlle = new System.Windows.Forms.RadioButton();
            this.ulblKassendatum = new Infragistics.Win.Misc.UltraLabel();
            this.rbLiefEinzeln = new System.Windows.Forms.RadioButton();
            this.uDropDownBtnLief = new Infragistics.Win.Misc.UltraDropDownButton();
            this.uDropDownBtnLager = new Infragistics.Win.Misc.UltraDropDownButton();
            this.uGroupBoxAusgabe = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnAusgabe = new System.Windows.Forms.Button();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.lblAusgabe = new System.Windows.Forms.Label();
            this.uceSort = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.upccLief = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccLager = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.btnSchliessen = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).BeginInit();
            this.uGroupBoxAusgabe.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uceSort)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.AutoScroll = true;
            this.panel1.Controls.Add(this.ultraGroupBox1);
            this.panel1.Location = new System.Drawing.Point(6, 27);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(990, 592);
            this.panel1.TabIndex = 0;
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            this.ultraGroupBox1.Appearance = appearance1;
            this.ultraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.HeaderSolid;
            this.ultraGroupBox1.Controls.Add(this.ultraLabel8);
            this.ultraGroupBox1.Controls.Add(this.ulblSollbestandUeberschreiten);
            this.ultraGroupBox1.Controls.Add(this.ulblSollbestandUeberschreiten2);
            this.ultraGroupBox1.Controls.Add(this.ulbl99);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel7);
            this.ultraGroupBox1.Controls.Add(this.cbVKPreis);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel6);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel5);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel4);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel3);
            this.ultraGroupBox1.Controls.Add(this.cbBestMindSoll);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel2);
            this.ultraGroupBox1.Controls.Add(this.cbArtikelBezLang);
            this.ultraGroupBox1.Controls.Add(this.cbLiefAlleGrupp);
            this.ultraGroupBox1.Controls.Add(this.cbGebindeAufrunden);
            this.ultraGroupBox1.Controls.Add(this.rbLiefAlle);
            this.ultraGroupBox1.Controls.Add(this.ulblKassendatum);
            this.ultraGroupBox1.Controls.Add(this.rbLiefEinzeln);
            this.ultraGroupBox1.Controls.Add(this.uDropDownBtnLief);
            this.ultraGroupBox1.Controls.Add(this.uDropDownBtnLager);
            this.ultraGroupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGroupBox1.Location = new System.Drawing.Point(12, 12);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new System.Drawing.Size(966, 568);
            this.ultraGroupBox1.TabIndex = 0;
            this.ultraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            // 
            // ultraLabel8
            // 
            appearance2.BackColor = System.Drawing.Color.Transparent;
            appearance2.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel8.Appearance = appearance2;
            this.ultraLabel8.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel8.Location = new System.Drawing.Point(29, 133);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(900, 24);
            this.ultraLabel8.TabIndex = 20;
            this.ultraLabel8.Text = "Pro Lager wird  ggf. auf ganze Einheiten aufgerundet.";
            // 
            // ulblSollbestandUeberschreiten
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            appearance3.ForeColor = System.Drawing.Color.Red;
            this.ulblSollbestandUeberschreiten.Appearance = appearance3;
            this.ulblSollbestandUeberschreiten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblSollbestandUeberschreiten.Location = new System.Drawing.Point(551, 153);
            this.ulblSollbestandUeberschreiten.Name = "ulblSollbestandUeberschreiten";
            this.ulblSollbestandUeberschreiten.Size = new System.Drawing.Size(187, 24);
            this.ulblSollbestandUeberschreiten.TabIndex = 6;
            this.ulblSollbestandUeberschreiten.Text = "ulblSollbestandUeberschreiten";
            // 
            // ulblSollbestandUeberschreiten2
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.ForeColor = System.Drawing.Color.Red;
            this.ulblSollbestandUeberschreiten2.Appearance = appearance4;
            this.ulblSollbestandUeberschreiten2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblSollbestandUeberschreiten2.Location = new System.Drawing.Point(29, 173);
            this.ulblSollbestandUeberschreiten2.Name = "ulblSollbestandUeberschreiten2";
            this.ulblSollbestandUeberschreiten2.Size = new System.Drawing.Size(931, 24);
            this.ulblSollbestandUeberschreiten2.TabIndex = 7;
            this.ulblSollbestandUeberschreiten2.Text = "ulblSollbestandUeberschreiten2";
            // 
            // ulbl99
            // 
            appearance5.BackColor = System.Drawing.Color.Transparent;
            appearance5.ForeColor = System.Drawing.Color.Red;
            this.ulbl99.Appearance = appearance5;
            this.ulbl99.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulbl99.Location = new System.Drawing.Point(29, 153);
            this.ulbl99.Name = "ulbl99";
            this.ulbl99.Size = new System.Drawing.Size(526, 24);
            this.ulbl99.TabIndex = 5;
            this.ulbl99.Text = "Einstellungen allgemein - Diverses-2: 'Bestellvorschlag: Sollbestand darf überschritten werden':";
            // 
            // ultraLabel7
            // 
            appearance6.BackColor = System.Drawing.Color.Transparent;
            appearance6.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.ultraLabel7.Appearance = appearance6;
            this.ultraLabel7.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel7.Location = new System.Drawing.Point(261, 320);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(368, 20);
            this.ultraLabel7.TabIndex = 14;
            this.ultraLabel7.Text = "Bei Auswahl mehrerer Lager wird die Gesamtmenge aufgerundet";
            // 
            // cbVKPreis
            // 
            this.cbVKPreis.AutoSize = true;
            this.cbVKPreis.BackColor = System.Drawing.Color.Transparent;
            this.cbVKPreis.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbVKPreis.Location = new System.Drawing.Point(29, 397);
            this.cbVKPreis.Name = "cbVKPreis";
            this.cbVKPreis.Size = new System.Drawing.Size(191, 20);
            this.cbVKPreis.TabIndex = 18;
            this.cbVKPreis.Text = "mit VK-Preis-1 bewerten";
            this.cbVKPreis.UseVisualStyleBackColor = false;
            // 
            // ultraLabel6
            // 
            appearance7.BackColor = System.Drawing.Color.Transparent;
            appearance7.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel6.Appearance = appearance7;
            this.ultraLabel6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel6.Location = new System.Drawing.Point(29, 103);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(900, 24);
            this.ultraLabel6.TabIndex = 4;
            this.ultraLabel6.Text = "(vgl. Stammdaten Artikel Bestände (nur bei Einkaufsartikeln): 'Fixe Lagerzuordnung: Gültig bei folgenden Arbeitsstationen')";
            // 
            // ultraLabel5
            // 
            appearance8.BackColor = System.Drawing.Color.Transparent;
            appearance8.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel5.Appearance = appearance8;
            this.ultraLabel5.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel5.Location = new System.Drawing.Point(29, 83);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(900, 24);
            this.ultraLabel5.TabIndex = 3;
            this.ultraLabel5.Text = "Beachten Sie auch, dass eine fixe Lagerzuordnung evt. nur an bestimmten Arbeitsstationen gilt.";
            // 
            // ultraLabel4
            // 
            appearance9.BackColor = System.Drawing.Color.Transparent;
            appearance9.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel4.Appearance = appearance9;
            this.ultraLabel4.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel4.Location = new System.Drawing.Point(29, 63);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(900, 24);
            this.ultraLabel4.TabIndex = 2;
            this.ultraLabel4.Text = "Ist einem Einkaufsartikel ein fixes Lager zugeordnet, so wird nur dieses Lager UND das Hauptlager (0) berücksichtigt.";
            // 
            // ultraLabel3
            // 
            appearance10.BackColor = System.Drawing.Color.Transparent;
            appearance10.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel3.Appearance = appearance10;
            this.ultraLabel3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel3.Location = new System.Drawing.Point(29, 33);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(900, 24);
            this.ultraLabel3.TabIndex = 1;
            this.ultraLabel3.Text = "Für 'Einheiten pro Gebinde' wird der Wert des ersten ausgewählten Lagers herangezogen.";
            // 
            // cbBestMindSoll
            // 
            this.cbBestMindSoll.AutoSize = true;
            this.cbBestMindSoll.BackColor = System.Drawing.Color.Transparent;
            this.cbBestMindSoll.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbBestMindSoll.Location = new System.Drawing.Point(29, 345);
            this.cbBestMindSoll.Name = "cbBestMindSoll";
            this.cbBestMindSoll.Size = new System.Drawing.Size(330, 20);
            this.cbBestMindSoll.TabIndex = 16;
            this.cbBestMindSoll.Text = "Bestand, Mindest- und Sollbestand anführen";
            this.cbBestMindSoll.UseVisualStyleBackColor = false;
            // 
            // ultraLabel2
            // 
            appearance11.BackColor = System.Drawing.Color.Transparent;
            appearance11.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel2.Appearance = appearance11;
            this.ultraLabel2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel2.Location = new System.Drawing.Point(29, 13);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(900, 24);
            this.ultraLabel2.TabIndex = 0;
            this.ultraLabel2.Text = "Bei Auswahl mehrerer Lager werden die Werte (Bestellmenge, Bestand, Mind.- und Sollbestand) aller Lager, die einen Bestellvorschlag auslösen, kumuliert.";
            // 
            // cbArtikelBezLang
            // 
            this.cbArtikelBezLang.AutoSize = true;
            this.cbArtikelBezLang.BackColor = System.Drawing.Color.Transparent;
            this.cbArtikelBezLang.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbArtikelBezLang.Location = new System.Drawing.Point(29, 371);
            this.cbArtikelBezLang.Name = "cbArtikelBezLang";
            this.cbArtikelBezLang.Size = new System.Drawing.Size(414, 20);
            this.cbArtikelBezLang.TabIndex = 17;
            this.cbArtikelBezLang.Text = "Artikel: 'Bezeichnung lang' verwenden (wenn vorhanden)";
            this.cbArtikelBezLang.UseVisualStyleBackColor = false;
            // 
            // cbLiefAlleGrupp
            // 
            this.cbLiefAlleGrupp.AutoSize = true;
            this.cbLiefAlleGrupp.BackColor = System.Drawing.Color.Transparent;
            this.cbLiefAlleGrupp.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbLiefAlleGrupp.Location = new System.Drawing.Point(175, 245);
            this.cbLiefAlleGrupp.Name = "cbLiefAlleGrupp";
            this.cbLiefAlleGrupp.Size = new System.Drawing.Size(170, 19);
            this.cbLiefAlleGrupp.TabIndex = 10;
            this.cbLiefAlleGrupp.Text = "gruppiert nach Lieferanten";
            this.cbLiefAlleGrupp.UseVisualStyleBackColor = false;
            // 
            // cbGebindeAufrunden
            // 
            this.cbGebindeAufrunden.AutoSize = true;
            this.cbGebindeAufrunden.BackColor = System.Drawing.Color.Transparent;
            this.cbGebindeAufrunden.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbGebindeAufrunden.Location = new System.Drawing.Point(29, 319);
            this.cbGebindeAufrunden.Name = "cbGebindeAufrunden";
            this.cbGebindeAufrunden.Size = new System.Drawing.Size(230, 20);
            this.cbGebindeAufrunden.TabIndex = 13;
            this.cbGebindeAufrunden.Text = "Auf ganze Gebinde aufrunden";
            this.cbGebindeAufrunden.UseVisualStyleBackColor = false;
            // 
            // rbLiefAlle
            // 
            this.rbLiefAlle.AutoSize = true;
            this.rbLiefAlle.BackColor = System.Drawing.Color.Transparent;
            this.rbLiefAlle.Checked = true;
            this.rbLiefAlle.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLiefAlle.Location = new System.Drawing.Point(29, 244);
            this.rbLiefAlle.Name = "rbLiefAlle";
            this.rbLiefAlle.Size = new System.Drawing.Size(134, 20);
            this.rbLiefAlle.TabIndex = 9;
            this.rbLiefAlle.TabStop = true;
            this.rbLiefAlle.Text = "Alle Lieferanten";
            this.rbLiefAlle.UseVisualStyleBackColor = false;
            this.rbLiefAlle.CheckedChanged += new System.EventHandler(this.rbLiefAlle_CheckedChanged);
            // 
            // ulblKassendatum
            // 
            appearance12.BackColor = System.Drawing.Color.Transparent;
            appearance12.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.ulblKassendatum.Appearance = appearance12;
            this.ulblKassendatum.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblKassendatum.Location = new System.Drawing.Point(29, 504);
            this.ulblKassendatum.Name = "ulblKassendatum";
            this.ulblKassendatum.Size = new System.Drawing.Size(208, 20);
            this.ulblKassendatum.TabIndex = 19;
            this.ulblKassendatum.Text = "Kassendatum";
            // 
            // rbLiefEinzeln
            // 
            this.rbLiefEinzeln.AutoSize = true;
            this.rbLiefEinzeln.BackColor = System.Drawing.Color.Transparent;
            this.rbLiefEinzeln.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbLiefEinzeln.Location = new System.Drawing.Point(29, 272);
            this.rbLiefEinzeln.Name = "rbLiefEinzeln";
            this.rbLiefEinzeln.Size = new System.Drawing.Size(90, 20);
            this.rbLiefEinzeln.TabIndex = 11;
            this.rbLiefEinzeln.Text = "Lieferant:";
            this.rbLiefEinzeln.UseVisualStyleBackColor = false;
            // 
            // uDropDownBtnLief
            // 
            appearance13.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.uDropDownBtnLief.Appearance = appearance13;
            this.uDropDownBtnLief.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            this.uDropDownBtnLief.Enabled = false;
            this.uDropDownBtnLief.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uDropDownBtnLief.Location = new System.Drawing.Point(175, 270);
            this.uDropDownBtnLief.Name = "uDropDownBtnLief";
            this.uDropDownBtnLief.Size = new System.Drawing.Size(239, 24);
            this.uDropDownBtnLief.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnLief.TabIndex = 12;
            this.uDropDownBtnLief.Text = "Lieferant";
            // 
            // uDropDownBtnLager
            // 
            appearance14.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.uDropDownBtnLager.Appearance = appearance14;
            this.uDropDownBtnLager.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            this.uDropDownBtnLager.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uDropDownBtnLager.Location = new System.Drawing.Point(175, 213);
            this.uDropDownBtnLager.Name = "uDropDownBtnLager";
            this.uDropDownBtnLager.Size = new System.Drawing.Size(239, 24);
            this.uDropDownBtnLager.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnLager.TabIndex = 8;
            this.uDropDownBtnLager.Text = "Lager";
            this.uDropDownBtnLager.ClosedUp += new System.EventHandler(this.uDropDownBtnLager_ClosedUp);
            // 
            // uGroupBoxAusgabe
            // 
            this.uGroupBoxAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.uGroupBoxAusgabe.Controls.Add(this.btnAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.ultraLabel1);
            this.uGroupBoxAusgabe.Controls.Add(this.lblAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.uceSort);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeDrucker);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeBildschirm);
            this.uGroupBoxAusgabe.Location = new System.Drawing.Point(335, 625);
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
            this.btnAusgabe.TabIndex = 2;
            this.btnAusgabe.Text = "Ausgabe";
            this.btnAusgabe.UseVisualStyleBackColor = true;
            this.btnAusgabe.Click += new System.EventHandler(this.btnAusgabe_Click);
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            appearance15.BackColor = System.Drawing.Color.Transparent;
            appearance15.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.ultraLabel1.Appearance = appearance15;
            this.ultraLabel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel1.Location = new System.Drawing.Point(12, 10);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(66, 20);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Sortierung:";
            // 
            // lblAusgabe
            // 
            this.lblAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblAusgabe.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAusgabe.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.lblAusgabe.Location = new System.Drawing.Point(217, 66);
            this.lblAusgabe.Name = "lblAusgabe";
            this.lblAusgabe.Size = new System.Drawing.Size(219, 15);
            this.lblAusgabe.TabIndex = 5;
            // 
            // uceSort
            // 
            this.uceSort.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            appearance16.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.uceSort.Appearance = appearance16;
            this.uceSort.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            this.uceSort.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceSort.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            appearance17.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.uceSort.ItemAppearance = appearance17;
            valueListItem1.DataValue = ((short)(0));
            valueListItem1.DisplayText = "ArtikelNr";
            valueListItem2.DataValue = ((short)(1));
            valueListItem2.DisplayText = "ArtikelBezeichnung";
            this.uceSort.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2});
            this.uceSort.Location = new System.Drawing.Point(12, 33);
            this.uceSort.MaxDropDownItems = 20;
            this.uceSort.Name = "uceSort";
            this.uceSort.Size = new System.Drawing.Size(181, 24);
            this.uceSort.TabIndex = 1;
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.AutoSize = true;
            this.rbAusgabeDrucker.BackColor = System.Drawing.Color.Transparent;
            this.rbAusgabeDrucker.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbAusgabeDrucker.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(353, 34);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(68, 19);
            this.rbAusgabeDrucker.TabIndex = 4;
            this.rbAusgabeDrucker.TabStop = true;
            this.rbAusgabeDrucker.Text = "Drucker";
            this.rbAusgabeDrucker.UseVisualStyleBackColor = false;
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.AutoSize = true;
            this.rbAusgabeBildschirm.BackColor = System.Drawing.Color.Transparent;
            this.rbAusgabeBildschirm.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbAusgabeBildschirm.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(353, 9);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(83, 19);
            this.rbAusgabeBildschirm.TabIndex = 3;
            this.rbAusgabeBildschirm.TabStop = true;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            this.rbAusgabeBildschirm.UseVisualStyleBackColor = false;
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSchliessen.Location = new System.Drawing.Point(864, 635);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(120, 53);
            this.btnSchliessen.TabIndex = 2;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.UseVisualStyleBackColor = true;
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // formKAWEBVSQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.btnSchliessen);
            this.Controls.Add(this.uGroupBoxAusgabe);
            this.Controls.Add(this.panel1);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.MinimumSize = new System.Drawing.Size(1000, 180);
            this.Name = "formKAWEBVSQL";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = " Bestellvorschlag";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formKAWEBVSQL_FormClosing);
            this.Load += new System.EventHandler(this.formKAWEBVSQL_Load);
            this.Shown += new System.EventHandler(this.formKAWEBVSQL_Shown);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ultraGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).EndInit();
            this.uGroupBoxAusgabe.ResumeLayout(false);
            this.uGroupBoxAusgabe.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uceSort)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private Infragistics.Win.Misc.UltraLabel ulblKassendatum;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxAusgabe;
        private System.Windows.Forms.RadioButton rbAusgabeDrucker;
        private System.Windows.Forms.RadioButton rbAusgabeBildschirm;
        private Infragistics.Win.Misc.UltraDropDownButton uDropDownBtnLief;
        private Infragistics.Win.Misc.UltraDropDownButton uDropDownBtnLager;
        private Infragistics.Win.Misc.UltraPopupControlContainer upccLief;
        private Infragistics.Win.Misc.UltraPopupControlContainer upccLager;
        private System.Windows.Forms.RadioButton rbLiefEinzeln;
        private System.Windows.Forms.RadioButton rbLiefAlle;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private System.Windows.Forms.CheckBox cbGebindeAufrunden;
        private System.Windows.Forms.CheckBox cbLiefAlleGrupp;
        private System.Windows.Forms.Label lblAusgabe;
        private System.Windows.Forms.CheckBox cbArtikelBezLang;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceSort;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private System.Windows.Forms.CheckBox cbBestMindSoll;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private System.Windows.Forms.Button btnAusgabe;
        private System.Windows.Forms.Button btnSchliessen;
        private System.Windows.Forms.CheckBox cbVKPreis;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        private Infragistics.Win.Misc.UltraLabel ulbl99;
        private Infragistics.Win.Misc.UltraLabel ulblSollbestandUeberschreiten;
        private Infragistics.Win.Misc.UltraLabel ulblSollbestandUeberschreiten2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel8;
    }
}
