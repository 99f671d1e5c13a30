namespace Masken.Gemeinsam
{
    partial class formAuswertung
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
            this.btnBerechnen = new System.Windows.Forms.Button();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.btnAusgabe = new System.Windows.Forms.Button();
            this.btnSchliessen = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            this.SuspendLayout();
            // 
            // ulblKassendatum
            // 
            this.ulblKassendatum.Location = new System.Drawing.Point(12, 12);
            this.ulblKassendatum.Name = "ulblKassendatum";
            this.ulblKassendatum.Size = new System.Drawing.Size(220, 23);
            this.ulblKassendatum.TabIndex = 0;
            this.ulblKassendatum.Text = "Kassendatum:";
            // 
            // ulblVon
            // 
            this.ulblVon.Location = new System.Drawing.Point(250, 12);
            this.ulblVon.Name = "ulblVon";
            this.ulblVon.Size = new System.Drawing.Size(80, 23);
            this.ulblVon.TabIndex = 1;
            this.ulblVon.Text = "Datum von";
            // 
            // udteVon
            // 
            this.udteVon.Location = new System.Drawing.Point(330, 10);
            this.udteVon.Name = "udteVon";
            this.udteVon.Size = new System.Drawing.Size(120, 21);
            this.udteVon.TabIndex = 2;
            // 
            // ulblBis
            // 
            this.ulblBis.Location = new System.Drawing.Point(465, 12);
            this.ulblBis.Name = "ulblBis";
            this.ulblBis.Size = new System.Drawing.Size(60, 23);
            this.ulblBis.TabIndex = 3;
            this.ulblBis.Text = "bis";
            // 
            // udteBis
            // 
            this.udteBis.Location = new System.Drawing.Point(525, 10);
            this.udteBis.Name = "udteBis";
            this.udteBis.Size = new System.Drawing.Size(120, 21);
            this.udteBis.TabIndex = 4;
            // 
            // btnBerechnen
            // 
            this.btnBerechnen.Location = new System.Drawing.Point(665, 8);
            this.btnBerechnen.Name = "btnBerechnen";
            this.btnBerechnen.Size = new System.Drawing.Size(110, 27);
            this.btnBerechnen.TabIndex = 5;
            this.btnBerechnen.Text = "Berechnen";
            this.btnBerechnen.UseVisualStyleBackColor = true;
            this.btnBerechnen.Click += new System.EventHandler(this.btnBerechnen_Click);
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraGrid1.Location = new System.Drawing.Point(12, 45);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(984, 633);
            this.ultraGrid1.TabIndex = 6;
            this.ultraGrid1.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ultraGrid1_InitializeLayout);
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(12, 693);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(110, 24);
            this.rbAusgabeBildschirm.TabIndex = 7;
            this.rbAusgabeBildschirm.TabStop = true;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            this.rbAusgabeBildschirm.UseVisualStyleBackColor = true;
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(130, 693);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(110, 24);
            this.rbAusgabeDrucker.TabIndex = 8;
            this.rbAusgabeDrucker.Text = "Drucker";
            this.rbAusgabeDrucker.UseVisualStyleBackColor = true;
            // 
            // btnAusgabe
            // 
            this.btnAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnAusgabe.Location = new System.Drawing.Point(250, 690);
            this.btnAusgabe.Name = "btnAusgabe";
            this.btnAusgabe.Size = new System.Drawing.Size(110, 30);
            this.btnAusgabe.TabIndex = 9;
            this.btnAusgabe.Text = "Ausgabe";
            this.btnAusgabe.UseVisualStyleBackColor = true;
            this.btnAusgabe.Click += new System.EventHandler(this.btnAusgabe_Click);
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSchliessen.Location = new System.Drawing.Point(886, 690);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(110, 30);
            this.btnSchliessen.TabIndex = 10;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.UseVisualStyleBackColor = true;
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // formAuswertung
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.ulblKassendatum);
            this.Controls.Add(this.ulblVon);
            this.Controls.Add(this.udteVon);
            this.Controls.Add(this.ulblBis);
            this.Controls.Add(this.udteBis);
            this.Controls.Add(this.btnBerechnen);
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this.rbAusgabeBildschirm);
            this.Controls.Add(this.rbAusgabeDrucker);
            this.Controls.Add(this.btnAusgabe);
            this.Controls.Add(this.btnSchliessen);
            this.Name = "formAuswertung";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Auswertung";
            this.Shown += new System.EventHandler(this.formAuswertung_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        protected Infragistics.Win.Misc.UltraLabel ulblKassendatum;
        protected Infragistics.Win.Misc.UltraLabel ulblVon;
        protected Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udteVon;
        protected Infragistics.Win.Misc.UltraLabel ulblBis;
        protected Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udteBis;
        protected System.Windows.Forms.Button btnBerechnen;
        protected Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        protected System.Windows.Forms.RadioButton rbAusgabeBildschirm;
        protected System.Windows.Forms.RadioButton rbAusgabeDrucker;
        protected System.Windows.Forms.Button btnAusgabe;
        protected System.Windows.Forms.Button btnSchliessen;
    }
}
