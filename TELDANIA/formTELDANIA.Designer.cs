namespace TELDANIA
{
    partial class formTELDANIA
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
            this.uGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.uceLief = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.uceLager = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatum = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.tbRechnungNr = new System.Windows.Forms.TextBox();
            this.ucbBezahlt = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.tbArtikelNr = new System.Windows.Forms.TextBox();
            this.btnArtikelstamm = new System.Windows.Forms.Button();
            this.ultraGridPos = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnBuchen = new System.Windows.Forms.Button();
            this.btnStatistik = new System.Windows.Forms.Button();
            this.btnSchliessen = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLief)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridPos)).BeginInit();
            this.uGroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // uGroupBox1
            // 
            this.uGroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uGroupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uGroupBox1.Controls.Add(this.ultraLabel1);
            this.uGroupBox1.Controls.Add(this.uceLief);
            this.uGroupBox1.Controls.Add(this.ultraLabel2);
            this.uGroupBox1.Controls.Add(this.uceLager);
            this.uGroupBox1.Controls.Add(this.ultraLabel3);
            this.uGroupBox1.Controls.Add(this.udtDatum);
            this.uGroupBox1.Controls.Add(this.ultraLabel4);
            this.uGroupBox1.Controls.Add(this.tbRechnungNr);
            this.uGroupBox1.Controls.Add(this.ucbBezahlt);
            this.uGroupBox1.Controls.Add(this.ultraLabel5);
            this.uGroupBox1.Controls.Add(this.tbArtikelNr);
            this.uGroupBox1.Controls.Add(this.btnArtikelstamm);
            this.uGroupBox1.Controls.Add(this.ultraGridPos);
            this.uGroupBox1.Location = new System.Drawing.Point(12, 12);
            this.uGroupBox1.Name = "uGroupBox1";
            this.uGroupBox1.Size = new System.Drawing.Size(984, 600);
            this.uGroupBox1.TabIndex = 0;
            this.uGroupBox1.Text = "Wareneingang";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(20, 30);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(150, 22);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Lieferant:";
            // 
            // uceLief
            // 
            this.uceLief.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceLief.Location = new System.Drawing.Point(180, 28);
            this.uceLief.Name = "uceLief";
            this.uceLief.Size = new System.Drawing.Size(300, 24);
            this.uceLief.TabIndex = 1;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(20, 62);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(150, 22);
            this.ultraLabel2.TabIndex = 2;
            this.ultraLabel2.Text = "Lager:";
            // 
            // uceLager
            // 
            this.uceLager.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceLager.Location = new System.Drawing.Point(180, 60);
            this.uceLager.Name = "uceLager";
            this.uceLager.Size = new System.Drawing.Size(300, 24);
            this.uceLager.TabIndex = 3;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(20, 94);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(150, 22);
            this.ultraLabel3.TabIndex = 4;
            this.ultraLabel3.Text = "Datum:";
            // 
            // udtDatum
            // 
            this.udtDatum.Location = new System.Drawing.Point(180, 92);
            this.udtDatum.Name = "udtDatum";
            this.udtDatum.Size = new System.Drawing.Size(130, 24);
            this.udtDatum.TabIndex = 5;
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(520, 30);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(160, 22);
            this.ultraLabel4.TabIndex = 6;
            this.ultraLabel4.Text = "Rechnungsnummer:";
            // 
            // tbRechnungNr
            // 
            this.tbRechnungNr.Location = new System.Drawing.Point(690, 28);
            this.tbRechnungNr.Name = "tbRechnungNr";
            this.tbRechnungNr.Size = new System.Drawing.Size(180, 24);
            this.tbRechnungNr.TabIndex = 7;
            // 
            // ucbBezahlt
            // 
            this.ucbBezahlt.Location = new System.Drawing.Point(690, 60);
            this.ucbBezahlt.Name = "ucbBezahlt";
            this.ucbBezahlt.Size = new System.Drawing.Size(200, 24);
            this.ucbBezahlt.TabIndex = 8;
            this.ucbBezahlt.Text = "Rechnung bezahlt";
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Location = new System.Drawing.Point(20, 136);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(150, 22);
            this.ultraLabel5.TabIndex = 9;
            this.ultraLabel5.Text = "Artikel:";
            // 
            // tbArtikelNr
            // 
            this.tbArtikelNr.Location = new System.Drawing.Point(180, 134);
            this.tbArtikelNr.Name = "tbArtikelNr";
            this.tbArtikelNr.Size = new System.Drawing.Size(130, 24);
            this.tbArtikelNr.TabIndex = 10;
            this.tbArtikelNr.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tbArtikelNr_KeyDown);
            // 
            // btnArtikelstamm
            // 
            this.btnArtikelstamm.Location = new System.Drawing.Point(320, 131);
            this.btnArtikelstamm.Name = "btnArtikelstamm";
            this.btnArtikelstamm.Size = new System.Drawing.Size(160, 30);
            this.btnArtikelstamm.TabIndex = 11;
            this.btnArtikelstamm.Text = "Artikelstamm";
            this.btnArtikelstamm.Click += new System.EventHandler(this.btnArtikelstamm_Click);
            // 
            // ultraGridPos
            // 
            this.ultraGridPos.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraGridPos.Location = new System.Drawing.Point(20, 172);
            this.ultraGridPos.Name = "ultraGridPos";
            this.ultraGridPos.Size = new System.Drawing.Size(944, 410);
            this.ultraGridPos.TabIndex = 12;
            this.ultraGridPos.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ultraGridPos_InitializeLayout);
            // 
            // btnBuchen
            // 
            this.btnBuchen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBuchen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnBuchen.Location = new System.Drawing.Point(612, 622);
            this.btnBuchen.Name = "btnBuchen";
            this.btnBuchen.Size = new System.Drawing.Size(120, 53);
            this.btnBuchen.TabIndex = 1;
            this.btnBuchen.Text = "Buchen";
            this.btnBuchen.Click += new System.EventHandler(this.btnBuchen_Click);
            // 
            // btnStatistik
            // 
            this.btnStatistik.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnStatistik.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnStatistik.Location = new System.Drawing.Point(738, 622);
            this.btnStatistik.Name = "btnStatistik";
            this.btnStatistik.Size = new System.Drawing.Size(120, 53);
            this.btnStatistik.TabIndex = 2;
            this.btnStatistik.Text = "Statistik";
            this.btnStatistik.Click += new System.EventHandler(this.btnStatistik_Click);
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSchliessen.Location = new System.Drawing.Point(864, 622);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(120, 53);
            this.btnSchliessen.TabIndex = 3;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // formTELDANIA
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1008, 687);
            this.Controls.Add(this.btnSchliessen);
            this.Controls.Add(this.btnStatistik);
            this.Controls.Add(this.btnBuchen);
            this.Controls.Add(this.uGroupBox1);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.MinimumSize = new System.Drawing.Size(1000, 180);
            this.Name = "formTELDANIA";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = " Wareneingang";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formTELDANIA_FormClosing);
            this.Shown += new System.EventHandler(this.formTELDANIA_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLief)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridPos)).EndInit();
            this.uGroupBox1.ResumeLayout(false);
            this.uGroupBox1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox uGroupBox1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceLief;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceLager;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtDatum;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private System.Windows.Forms.TextBox tbRechnungNr;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbBezahlt;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private System.Windows.Forms.TextBox tbArtikelNr;
        private System.Windows.Forms.Button btnArtikelstamm;
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridPos;
        private System.Windows.Forms.Button btnBuchen;
        private System.Windows.Forms.Button btnStatistik;
        private System.Windows.Forms.Button btnSchliessen;
    }
}
