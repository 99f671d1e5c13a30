namespace KassePelrivexBoniersystem {
    partial class DboxSplittenH {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnRechnung = new System.Windows.Forms.Button();
            this.btnZurueck = new System.Windows.Forms.Button();
            this.lstPos1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader2 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader3 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader4 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader6 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.lstPos2 = new System.Windows.Forms.ListView();
            this.columnHeader7 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader8 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader9 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader10 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader12 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.chkretrkomplett = new System.Windows.Forms.CheckBox();
            this.btnTiUmbu = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.button3 = new System.Windows.Forms.Button();
            this.button4 = new System.Windows.Forms.Button();
            this.button5 = new System.Windows.Forms.Button();
            this.button6 = new System.Windows.Forms.Button();
            this.button7 = new System.Windows.Forms.Button();
            this.button8 = new System.Windows.Forms.Button();
            this.button9 = new System.Windows.Forms.Button();
            this.btnMaison = new System.Windows.Forms.Button();
            this.btnChip = new System.Windows.Forms.Button();
            this.btnC = new System.Windows.Forms.Button();
            this.lblMenge = new System.Windows.Forms.Label();
            this.slResizer1 = new Klik.Windows.Forms.SizeLib.v3.SLResizer(this.components);
            this.panel1 = new System.Windows.Forms.Panel();
            this.button0 = new System.Windows.Forms.Button();
            this.btnUp = new System.Windows.Forms.Button();
            this.btnDown = new System.Windows.Forms.Button();
            this.btnZoom = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.slResizer1)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnRechnung
            // 
            this.btnRechnung.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnRechnung.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.btnRechnung.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnRechnung.Location = new System.Drawing.Point(357, 857);
            this.btnRechnung.Name = "btnRechnung";
            this.btnRechnung.Size = new System.Drawing.Size(183, 84);
            this.btnRechnung.TabIndex = 2;
            this.btnRechnung.Text = "Rechnung";
            this.btnRechnung.UseVisualStyleBackColor = false;
            this.btnRechnung.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnZurueck
            // 
            this.btnZurueck.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnZurueck.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnZurueck.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.btnZurueck.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnZurueck.Location = new System.Drawing.Point(357, 797);
            this.btnZurueck.Name = "btnZurueck";
            this.btnZurueck.Size = new System.Drawing.Size(183, 55);
            this.btnZurueck.TabIndex = 1;
            this.btnZurueck.Text = "Zurück";
            this.btnZurueck.UseVisualStyleBackColor = false;
            this.btnZurueck.Click += new System.EventHandler(this.btnZurueck_Click);
            // 
            // lstPos1
            // 
            this.lstPos1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lstPos1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lstPos1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader6});
            this.lstPos1.Font = new System.Drawing.Font("Courier New", 21.75F, System.Drawing.FontStyle.Bold);
            this.lstPos1.FullRowSelect = true;
            this.lstPos1.GridLines = true;
            this.lstPos1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lstPos1.HoverSelection = true;
            this.lstPos1.Location = new System.Drawing.Point(1, 3);
            this.lstPos1.MultiSelect = false;
            this.lstPos1.Name = "lstPos1";
            this.lstPos1.Size = new System.Drawing.Size(675, 351);
            this.lstPos1.TabIndex = 0;
            this.lstPos1.Tag = "SPLITT1";
            this.lstPos1.UseCompatibleStateImageBehavior = false;
            this.lstPos1.View = System.Windows.Forms.View.Details;
            this.lstPos1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lstPos1_MouseUp);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Retr";
            this.columnHeader1.Width = 90;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Me";
            this.columnHeader2.Width = 75;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Artikel";
            this.columnHeader3.Width = 400;
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "EPr";
            this.columnHeader4.Width = 96;
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "Zeile";
            this.columnHeader6.Width = 0;
            // 
            // lstPos2
            // 
            this.lstPos2.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lstPos2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lstPos2.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9,
            this.columnHeader10,
            this.columnHeader12});
            this.lstPos2.Font = new System.Drawing.Font("Courier New", 21.75F, System.Drawing.FontStyle.Bold);
            this.lstPos2.FullRowSelect = true;
            this.lstPos2.GridLines = true;
            this.lstPos2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lstPos2.HoverSelection = true;
            this.lstPos2.Location = new System.Drawing.Point(1, 360);
            this.lstPos2.MultiSelect = false;
            this.lstPos2.Name = "lstPos2";
            this.lstPos2.Size = new System.Drawing.Size(675, 364);
            this.lstPos2.TabIndex = 19;
            this.lstPos2.Tag = "SPLITT2";
            this.lstPos2.UseCompatibleStateImageBehavior = false;
            this.lstPos2.View = System.Windows.Forms.View.Details;
            this.lstPos2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lstPos1_MouseUp);
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "Retr";
            this.columnHeader7.Width = 90;
            // 
            // columnHeader8
            // 
            this.columnHeader8.Text = "Me";
            this.columnHeader8.Width = 75;
            // 
            // columnHeader9
            // 
            this.columnHeader9.Text = "Artikel";
            this.columnHeader9.Width = 400;
            // 
            // columnHeader10
            // 
            this.columnHeader10.Text = "EPr";
            this.columnHeader10.Width = 94;
            // 
            // columnHeader12
            // 
            this.columnHeader12.Text = "Zeile";
            this.columnHeader12.Width = 0;
            // 
            // chkretrkomplett
            // 
            this.chkretrkomplett.AutoSize = true;
            this.chkretrkomplett.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.chkretrkomplett.Location = new System.Drawing.Point(4, 4);
            this.chkretrkomplett.Name = "chkretrkomplett";
            this.chkretrkomplett.Size = new System.Drawing.Size(525, 35);
            this.chkretrkomplett.TabIndex = 20;
            this.chkretrkomplett.Text = "Rechnungsträger komplett übertragen";
            this.chkretrkomplett.UseVisualStyleBackColor = true;
            this.chkretrkomplett.CheckedChanged += new System.EventHandler(this.chkretrkomplett_CheckedChanged);
            // 
            // btnTiUmbu
            // 
            this.btnTiUmbu.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnTiUmbu.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.btnTiUmbu.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnTiUmbu.Location = new System.Drawing.Point(163, 857);
            this.btnTiUmbu.Name = "btnTiUmbu";
            this.btnTiUmbu.Size = new System.Drawing.Size(186, 84);
            this.btnTiUmbu.TabIndex = 21;
            this.btnTiUmbu.Text = "Tisch umbuchen";
            this.btnTiUmbu.UseVisualStyleBackColor = false;
            this.btnTiUmbu.Click += new System.EventHandler(this.btnTiUmbu_Click);
            // 
            // button1
            // 
            this.button1.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button1.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button1.Location = new System.Drawing.Point(546, 829);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(70, 59);
            this.button1.TabIndex = 22;
            this.button1.Text = "1";
            this.button1.UseVisualStyleBackColor = false;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // button2
            // 
            this.button2.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button2.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button2.Location = new System.Drawing.Point(614, 829);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(71, 59);
            this.button2.TabIndex = 23;
            this.button2.Text = "2";
            this.button2.UseVisualStyleBackColor = false;
            this.button2.Click += new System.EventHandler(this.button1_Click);
            // 
            // button3
            // 
            this.button3.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button3.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button3.Location = new System.Drawing.Point(682, 829);
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(66, 59);
            this.button3.TabIndex = 24;
            this.button3.Text = "3";
            this.button3.UseVisualStyleBackColor = false;
            this.button3.Click += new System.EventHandler(this.button1_Click);
            // 
            // button4
            // 
            this.button4.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button4.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button4.Location = new System.Drawing.Point(546, 776);
            this.button4.Name = "button4";
            this.button4.Size = new System.Drawing.Size(70, 56);
            this.button4.TabIndex = 25;
            this.button4.Text = "4";
            this.button4.UseVisualStyleBackColor = false;
            this.button4.Click += new System.EventHandler(this.button1_Click);
            // 
            // button5
            // 
            this.button5.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button5.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button5.Location = new System.Drawing.Point(614, 776);
            this.button5.Name = "button5";
            this.button5.Size = new System.Drawing.Size(71, 56);
            this.button5.TabIndex = 26;
            this.button5.Text = "5";
            this.button5.UseVisualStyleBackColor = false;
            this.button5.Click += new System.EventHandler(this.button1_Click);
            // 
            // button6
            // 
            this.button6.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button6.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button6.Location = new System.Drawing.Point(682, 776);
            this.button6.Name = "button6";
            this.button6.Size = new System.Drawing.Size(66, 56);
            this.button6.TabIndex = 27;
            this.button6.Text = "6";
            this.button6.UseVisualStyleBackColor = false;
            this.button6.Click += new System.EventHandler(this.button1_Click);
            // 
            // button7
            // 
            this.button7.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button7.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button7.Location = new System.Drawing.Point(546, 720);
            this.button7.Name = "button7";
            this.button7.Size = new System.Drawing.Size(70, 59);
            this.button7.TabIndex = 28;
            this.button7.Text = "7";
            this.button7.UseVisualStyleBackColor = false;
            this.button7.Click += new System.EventHandler(this.button1_Click);
            // 
            // button8
            // 
            this.button8.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button8.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button8.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button8.Location = new System.Drawing.Point(614, 720);
            this.button8.Name = "button8";
            this.button8.Size = new System.Drawing.Size(71, 59);
            this.button8.TabIndex = 29;
            this.button8.Text = "8";
            this.button8.UseVisualStyleBackColor = false;
            this.button8.Click += new System.EventHandler(this.button1_Click);
            // 
            // button9
            // 
            this.button9.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button9.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button9.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button9.Location = new System.Drawing.Point(682, 720);
            this.button9.Name = "button9";
            this.button9.Size = new System.Drawing.Size(66, 59);
            this.button9.TabIndex = 30;
            this.button9.Text = "9";
            this.button9.UseVisualStyleBackColor = false;
            this.button9.Click += new System.EventHandler(this.button1_Click);
            // 
            // btnMaison
            // 
            this.btnMaison.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnMaison.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.btnMaison.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnMaison.Location = new System.Drawing.Point(1, 797);
            this.btnMaison.Name = "btnMaison";
            this.btnMaison.Size = new System.Drawing.Size(121, 52);
            this.btnMaison.TabIndex = 31;
            this.btnMaison.Text = "Maison";
            this.btnMaison.UseVisualStyleBackColor = false;
            this.btnMaison.Click += new System.EventHandler(this.btnMaison_Click);
            // 
            // btnChip
            // 
            this.btnChip.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnChip.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.btnChip.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnChip.Location = new System.Drawing.Point(1, 857);
            this.btnChip.Name = "btnChip";
            this.btnChip.Size = new System.Drawing.Size(121, 71);
            this.btnChip.TabIndex = 32;
            this.btnChip.Text = "Chip";
            this.btnChip.UseVisualStyleBackColor = false;
            this.btnChip.Click += new System.EventHandler(this.btnChip_Click);
            // 
            // btnC
            // 
            this.btnC.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnC.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.btnC.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnC.Location = new System.Drawing.Point(682, 883);
            this.btnC.Name = "btnC";
            this.btnC.Size = new System.Drawing.Size(66, 58);
            this.btnC.TabIndex = 33;
            this.btnC.Text = "C";
            this.btnC.UseVisualStyleBackColor = false;
            this.btnC.Click += new System.EventHandler(this.btnC_Click);
            // 
            // lblMenge
            // 
            this.lblMenge.AutoSize = true;
            this.lblMenge.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.lblMenge.Location = new System.Drawing.Point(454, 765);
            this.lblMenge.Name = "lblMenge";
            this.lblMenge.Size = new System.Drawing.Size(86, 31);
            this.lblMenge.TabIndex = 34;
            this.lblMenge.Text = "label1";
            // 
            // slResizer1
            // 
            this.slResizer1.MainContainer = this;
            this.slResizer1.MainContainerStartSize = new System.Drawing.Size(750, 940);
            this.slResizer1.AfterResize += new Klik.Windows.Forms.SizeLib.v3.SLResizer.AfterResizeEventHandler(this.slResizer1_AfterResize);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chkretrkomplett);
            this.panel1.Location = new System.Drawing.Point(1, 720);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(539, 42);
            this.panel1.TabIndex = 35;
            this.panel1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.panel1_MouseClick);
            // 
            // button0
            // 
            this.button0.BackColor = System.Drawing.Color.LightSteelBlue;
            this.button0.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold);
            this.button0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.button0.Location = new System.Drawing.Point(614, 883);
            this.button0.Name = "button0";
            this.button0.Size = new System.Drawing.Size(71, 58);
            this.button0.TabIndex = 36;
            this.button0.Text = "0";
            this.button0.UseVisualStyleBackColor = false;
            this.button0.Click += new System.EventHandler(this.button1_Click);
            // 
            // btnUp
            // 
            this.btnUp.BackColor = System.Drawing.Color.CornflowerBlue;
            this.btnUp.BackgroundImage = global::KassePelrivexBoniersystem.Resource1.up;
            this.btnUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.btnUp.Location = new System.Drawing.Point(682, 297);
            this.btnUp.Name = "btnUp";
            this.btnUp.Size = new System.Drawing.Size(66, 57);
            this.btnUp.TabIndex = 48;
            this.btnUp.UseVisualStyleBackColor = false;
            this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
            // 
            // btnDown
            // 
            this.btnDown.BackColor = System.Drawing.Color.CornflowerBlue;
            this.btnDown.BackgroundImage = global::KassePelrivexBoniersystem.Resource1.down;
            this.btnDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.btnDown.Location = new System.Drawing.Point(682, 3);
            this.btnDown.Name = "btnDown";
            this.btnDown.Size = new System.Drawing.Size(69, 60);
            this.btnDown.TabIndex = 49;
            this.btnDown.UseVisualStyleBackColor = false;
            this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
            // 
            // btnZoom
            // 
            this.btnZoom.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnZoom.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F);
            this.btnZoom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnZoom.Location = new System.Drawing.Point(163, 797);
            this.btnZoom.Name = "btnZoom";
            this.btnZoom.Size = new System.Drawing.Size(186, 54);
            this.btnZoom.TabIndex = 50;
            this.btnZoom.Text = "Zoom";
            this.btnZoom.UseVisualStyleBackColor = false;
            this.btnZoom.Click += new System.EventHandler(this.btnZoom_Click);
            // 
            // DboxSplittenH
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.LightGray;
            this.CancelButton = this.btnZurueck;
            this.ClientSize = new System.Drawing.Size(750, 940);
            this.ControlBox = false;
            this.Controls.Add(this.btnZoom);
            this.Controls.Add(this.btnDown);
            this.Controls.Add(this.btnUp);
            this.Controls.Add(this.button0);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.lstPos1);
            this.Controls.Add(this.lblMenge);
            this.Controls.Add(this.btnC);
            this.Controls.Add(this.btnChip);
            this.Controls.Add(this.btnMaison);
            this.Controls.Add(this.button9);
            this.Controls.Add(this.button8);
            this.Controls.Add(this.button7);
            this.Controls.Add(this.button6);
            this.Controls.Add(this.button5);
            this.Controls.Add(this.button4);
            this.Controls.Add(this.button3);
            this.Controls.Add(this.button2);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.btnTiUmbu);
            this.Controls.Add(this.lstPos2);
            this.Controls.Add(this.btnRechnung);
            this.Controls.Add(this.btnZurueck);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "DboxSplittenH";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DboxSplitten_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.DboxSplitten_FormClosed);
            this.Load += new System.EventHandler(this.DboxSplitten_Load);
            this.Shown += new System.EventHandler(this.DboxSplitten_Shown);
            this.SizeChanged += new System.EventHandler(this.DboxSplitten_SizeChanged);
            ((System.ComponentModel.ISupportInitialize)(this.slResizer1)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.ListView lstPos1;
        private System.Windows.Forms.Button btnZurueck;
        private System.Windows.Forms.Button btnRechnung;
        private System.Windows.Forms.Button btnTiUmbu;
        private System.Windows.Forms.CheckBox chkretrkomplett;
        private System.Windows.Forms.ListView lstPos2;
        private System.Windows.Forms.Button button9;
        private System.Windows.Forms.Button button8;
        private System.Windows.Forms.Button button7;
        private System.Windows.Forms.Button button6;
        private System.Windows.Forms.Button button5;
        private System.Windows.Forms.Button button4;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.Button button2;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.Button btnChip;
        private System.Windows.Forms.Button btnMaison;
        private System.Windows.Forms.Button btnC;
        private System.Windows.Forms.ColumnHeader columnHeader7;
        private System.Windows.Forms.ColumnHeader columnHeader8;
        private System.Windows.Forms.ColumnHeader columnHeader9;
        private System.Windows.Forms.ColumnHeader columnHeader10;
        private System.Windows.Forms.ColumnHeader columnHeader12;
        private System.Windows.Forms.Label lblMenge;
        private Klik.Windows.Forms.SizeLib.v3.SLResizer slResizer1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button button0;
        private System.Windows.Forms.Button btnUp;
        private System.Windows.Forms.Button btnDown;
        private System.Windows.Forms.Button btnZoom;
    }
}
