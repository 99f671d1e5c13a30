namespace KAPRTASQL
{
    partial class formKAPRTASQL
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
            this.ulblKassendatum = new Infragistics.Win.Misc.UltraLabel();
            this.ulblVon = new Infragistics.Win.Misc.UltraLabel();
            this.udteVon = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ulblBis = new Infragistics.Win.Misc.UltraLabel();
            this.udteBis = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.ulblAnzahl = new Infragistics.Win.Misc.UltraLabel();
            this.nudAnzahl = new System.Windows.Forms.NumericUpDown();
            this.cbDatenexport = new System.Windows.Forms.CheckBox();
            this.btnTagesabschluss = new System.Windows.Forms.Button();
            this.btnSchliessen = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.nudAnzahl)).BeginInit();
            this.SuspendLayout();
            // 
            // ulblKassendatum
            // 
            this.ulblKassendatum.Location = new System.Drawing.Point(20, 15);
            this.ulblKassendatum.Name = "ulblKassendatum";
            this.ulblKassendatum.Size = new System.Drawing.Size(300, 23);
            this.ulblKassendatum.TabIndex = 0;
            this.ulblKassendatum.Text = "Kassendatum:";
            // 
            // ulblVon
            // 
            this.ulblVon.Location = new System.Drawing.Point(20, 55);
            this.ulblVon.Name = "ulblVon";
            this.ulblVon.Size = new System.Drawing.Size(90, 23);
            this.ulblVon.TabIndex = 1;
            this.ulblVon.Text = "Datum von";
            // 
            // udteVon
            // 
            this.udteVon.Location = new System.Drawing.Point(110, 53);
            this.udteVon.Name = "udteVon";
            this.udteVon.Size = new System.Drawing.Size(120, 21);
            this.udteVon.TabIndex = 2;
            // 
            // ulblBis
            // 
            this.ulblBis.Location = new System.Drawing.Point(250, 55);
            this.ulblBis.Name = "ulblBis";
            this.ulblBis.Size = new System.Drawing.Size(40, 23);
            this.ulblBis.TabIndex = 3;
            this.ulblBis.Text = "bis";
            // 
            // udteBis
            // 
            this.udteBis.Location = new System.Drawing.Point(290, 53);
            this.udteBis.Name = "udteBis";
            this.udteBis.Size = new System.Drawing.Size(120, 21);
            this.udteBis.TabIndex = 4;
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(20, 95);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(110, 24);
            this.rbAusgabeBildschirm.TabIndex = 5;
            this.rbAusgabeBildschirm.TabStop = true;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            this.rbAusgabeBildschirm.UseVisualStyleBackColor = true;
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(140, 95);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(100, 24);
            this.rbAusgabeDrucker.TabIndex = 6;
            this.rbAusgabeDrucker.Text = "Drucker";
            this.rbAusgabeDrucker.UseVisualStyleBackColor = true;
            // 
            // ulblAnzahl
            // 
            this.ulblAnzahl.Location = new System.Drawing.Point(250, 98);
            this.ulblAnzahl.Name = "ulblAnzahl";
            this.ulblAnzahl.Size = new System.Drawing.Size(100, 23);
            this.ulblAnzahl.TabIndex = 7;
            this.ulblAnzahl.Text = "Ausdrucke";
            // 
            // nudAnzahl
            // 
            this.nudAnzahl.Location = new System.Drawing.Point(350, 95);
            this.nudAnzahl.Maximum = new decimal(new int[] { 9, 0, 0, 0 });
            this.nudAnzahl.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.nudAnzahl.Name = "nudAnzahl";
            this.nudAnzahl.Size = new System.Drawing.Size(60, 20);
            this.nudAnzahl.TabIndex = 8;
            this.nudAnzahl.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // cbDatenexport
            // 
            this.cbDatenexport.Location = new System.Drawing.Point(20, 135);
            this.cbDatenexport.Name = "cbDatenexport";
            this.cbDatenexport.Size = new System.Drawing.Size(200, 24);
            this.cbDatenexport.TabIndex = 9;
            this.cbDatenexport.Text = "Datenexport";
            this.cbDatenexport.UseVisualStyleBackColor = true;
            // 
            // btnTagesabschluss
            // 
            this.btnTagesabschluss.Location = new System.Drawing.Point(20, 180);
            this.btnTagesabschluss.Name = "btnTagesabschluss";
            this.btnTagesabschluss.Size = new System.Drawing.Size(180, 32);
            this.btnTagesabschluss.TabIndex = 10;
            this.btnTagesabschluss.Text = "Tagesabschluss";
            this.btnTagesabschluss.UseVisualStyleBackColor = true;
            this.btnTagesabschluss.Click += new System.EventHandler(this.btnTagesabschluss_Click);
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Location = new System.Drawing.Point(290, 180);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(120, 32);
            this.btnSchliessen.TabIndex = 11;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.UseVisualStyleBackColor = true;
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // formKAPRTASQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.ulblKassendatum);
            this.Controls.Add(this.ulblVon);
            this.Controls.Add(this.udteVon);
            this.Controls.Add(this.ulblBis);
            this.Controls.Add(this.udteBis);
            this.Controls.Add(this.rbAusgabeBildschirm);
            this.Controls.Add(this.rbAusgabeDrucker);
            this.Controls.Add(this.ulblAnzahl);
            this.Controls.Add(this.nudAnzahl);
            this.Controls.Add(this.cbDatenexport);
            this.Controls.Add(this.btnTagesabschluss);
            this.Controls.Add(this.btnSchliessen);
            this.Name = "formKAPRTASQL";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Tagesabschluss";
            this.Shown += new System.EventHandler(this.formKAPRTASQL_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.nudAnzahl)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel ulblKassendatum;
        private Infragistics.Win.Misc.UltraLabel ulblVon;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udteVon;
        private Infragistics.Win.Misc.UltraLabel ulblBis;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udteBis;
        private System.Windows.Forms.RadioButton rbAusgabeBildschirm;
        private System.Windows.Forms.RadioButton rbAusgabeDrucker;
        private Infragistics.Win.Misc.UltraLabel ulblAnzahl;
        private System.Windows.Forms.NumericUpDown nudAnzahl;
        private System.Windows.Forms.CheckBox cbDatenexport;
        private System.Windows.Forms.Button btnTagesabschluss;
        private System.Windows.Forms.Button btnSchliessen;
    }
}
