namespace KAPRBASQL
{
    partial class formKAPRBASQL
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
            this.uceBediener = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumVon = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumBis = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ucbArtikeldetails = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rbBildschirm = new System.Windows.Forms.RadioButton();
            this.rbDrucker = new System.Windows.Forms.RadioButton();
            this.btnSchliessen = new System.Windows.Forms.Button();
            this.btnAusgabe = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBediener)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbArtikeldetails)).BeginInit();
            this.uGroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // uGroupBox1
            // 
            this.uGroupBox1.Controls.Add(this.ultraLabel1);
            this.uGroupBox1.Controls.Add(this.uceBediener);
            this.uGroupBox1.Controls.Add(this.ultraLabel2);
            this.uGroupBox1.Controls.Add(this.udtDatumVon);
            this.uGroupBox1.Controls.Add(this.ultraLabel3);
            this.uGroupBox1.Controls.Add(this.udtDatumBis);
            this.uGroupBox1.Controls.Add(this.ucbArtikeldetails);
            this.uGroupBox1.Controls.Add(this.rbBildschirm);
            this.uGroupBox1.Controls.Add(this.rbDrucker);
            this.uGroupBox1.Controls.Add(this.btnSchliessen);
            this.uGroupBox1.Controls.Add(this.btnAusgabe);
            this.uGroupBox1.Location = new System.Drawing.Point(12, 12);
            this.uGroupBox1.Name = "uGroupBox1";
            this.uGroupBox1.Size = new System.Drawing.Size(400, 230);
            this.uGroupBox1.TabIndex = 0;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(15, 25);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(90, 20);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Bediener";
            // 
            // uceBediener
            // 
            this.uceBediener.Location = new System.Drawing.Point(110, 22);
            this.uceBediener.Name = "uceBediener";
            this.uceBediener.Size = new System.Drawing.Size(270, 21);
            this.uceBediener.TabIndex = 1;
            this.uceBediener.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(15, 55);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(90, 20);
            this.ultraLabel2.TabIndex = 2;
            this.ultraLabel2.Text = "Datum von";
            // 
            // udtDatumVon
            // 
            this.udtDatumVon.Location = new System.Drawing.Point(110, 52);
            this.udtDatumVon.Name = "udtDatumVon";
            this.udtDatumVon.Size = new System.Drawing.Size(120, 21);
            this.udtDatumVon.TabIndex = 3;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(235, 55);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(25, 20);
            this.ultraLabel3.TabIndex = 4;
            this.ultraLabel3.Text = "bis";
            // 
            // udtDatumBis
            // 
            this.udtDatumBis.Location = new System.Drawing.Point(260, 52);
            this.udtDatumBis.Name = "udtDatumBis";
            this.udtDatumBis.Size = new System.Drawing.Size(120, 21);
            this.udtDatumBis.TabIndex = 5;
            // 
            // ucbArtikeldetails
            // 
            this.ucbArtikeldetails.Location = new System.Drawing.Point(110, 85);
            this.ucbArtikeldetails.Name = "ucbArtikeldetails";
            this.ucbArtikeldetails.Size = new System.Drawing.Size(270, 20);
            this.ucbArtikeldetails.TabIndex = 6;
            this.ucbArtikeldetails.Text = "Ausdruck mit Artikeldetailsummen";
            // 
            // rbBildschirm
            // 
            this.rbBildschirm.Location = new System.Drawing.Point(110, 115);
            this.rbBildschirm.Name = "rbBildschirm";
            this.rbBildschirm.Size = new System.Drawing.Size(120, 22);
            this.rbBildschirm.TabIndex = 7;
            this.rbBildschirm.Text = "Bildschirm";
            // 
            // rbDrucker
            // 
            this.rbDrucker.Location = new System.Drawing.Point(240, 115);
            this.rbDrucker.Name = "rbDrucker";
            this.rbDrucker.Size = new System.Drawing.Size(120, 22);
            this.rbDrucker.TabIndex = 8;
            this.rbDrucker.Text = "Drucker";
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Location = new System.Drawing.Point(110, 160);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(130, 50);
            this.btnSchliessen.TabIndex = 9;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // btnAusgabe
            // 
            this.btnAusgabe.Location = new System.Drawing.Point(250, 160);
            this.btnAusgabe.Name = "btnAusgabe";
            this.btnAusgabe.Size = new System.Drawing.Size(130, 50);
            this.btnAusgabe.TabIndex = 10;
            this.btnAusgabe.Text = "Ausgabe";
            this.btnAusgabe.Click += new System.EventHandler(this.btnAusgabe_Click);
            // 
            // formKAPRBASQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.uGroupBox1);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formKAPRBASQL";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Bedienerabrechnung";
            this.AcceptButton = this.btnAusgabe;
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBediener)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbArtikeldetails)).EndInit();
            this.uGroupBox1.ResumeLayout(false);
            this.uGroupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox uGroupBox1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceBediener;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtDatumVon;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtDatumBis;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbArtikeldetails;
        private System.Windows.Forms.RadioButton rbBildschirm;
        private System.Windows.Forms.RadioButton rbDrucker;
        private System.Windows.Forms.Button btnSchliessen;
        private System.Windows.Forms.Button btnAusgabe;
    }
}
