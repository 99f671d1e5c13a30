namespace KABDSQL
{
    partial class formKABDSQLfilter
    {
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
            this.uGroupBoxSpeichern = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.tbFilterName = new System.Windows.Forms.TextBox();
            this.ucbStandard = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ubtnSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.uGroupBoxLaden = new Infragistics.Win.Misc.UltraGroupBox();
            this.ulvFilter = new Infragistics.Win.UltraWinListView.UltraListView();
            this.ubtnLaden = new Infragistics.Win.Misc.UltraButton();
            this.ubtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxSpeichern)).BeginInit();
            this.uGroupBoxSpeichern.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxLaden)).BeginInit();
            this.uGroupBoxLaden.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ulvFilter)).BeginInit();
            this.SuspendLayout();
            // 
            // uGroupBoxSpeichern
            // 
            this.uGroupBoxSpeichern.Controls.Add(this.ultraLabel1);
            this.uGroupBoxSpeichern.Controls.Add(this.tbFilterName);
            this.uGroupBoxSpeichern.Controls.Add(this.ucbStandard);
            this.uGroupBoxSpeichern.Controls.Add(this.ubtnSpeichern);
            this.uGroupBoxSpeichern.Location = new System.Drawing.Point(12, 12);
            this.uGroupBoxSpeichern.Name = "uGroupBoxSpeichern";
            this.uGroupBoxSpeichern.Size = new System.Drawing.Size(360, 110);
            this.uGroupBoxSpeichern.TabIndex = 0;
            this.uGroupBoxSpeichern.Text = "Aktuelle Filtereinstellung speichern";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(10, 27);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(50, 20);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Name";
            // 
            // tbFilterName
            // 
            this.tbFilterName.Location = new System.Drawing.Point(66, 24);
            this.tbFilterName.MaxLength = 25;
            this.tbFilterName.Name = "tbFilterName";
            this.tbFilterName.Size = new System.Drawing.Size(200, 20);
            this.tbFilterName.TabIndex = 1;
            // 
            // ucbStandard
            // 
            this.ucbStandard.Location = new System.Drawing.Point(66, 52);
            this.ucbStandard.Name = "ucbStandard";
            this.ucbStandard.Size = new System.Drawing.Size(280, 20);
            this.ucbStandard.TabIndex = 2;
            this.ucbStandard.Text = "Standardfilter (beim Öffnen laden)";
            // 
            // ubtnSpeichern
            // 
            this.ubtnSpeichern.Location = new System.Drawing.Point(66, 76);
            this.ubtnSpeichern.Name = "ubtnSpeichern";
            this.ubtnSpeichern.Size = new System.Drawing.Size(120, 26);
            this.ubtnSpeichern.TabIndex = 3;
            this.ubtnSpeichern.Text = "Speichern";
            this.ubtnSpeichern.Click += new System.EventHandler(this.ubtnSpeichern_Click);
            // 
            // uGroupBoxLaden
            // 
            this.uGroupBoxLaden.Controls.Add(this.ulvFilter);
            this.uGroupBoxLaden.Controls.Add(this.ubtnLaden);
            this.uGroupBoxLaden.Location = new System.Drawing.Point(12, 130);
            this.uGroupBoxLaden.Name = "uGroupBoxLaden";
            this.uGroupBoxLaden.Size = new System.Drawing.Size(360, 220);
            this.uGroupBoxLaden.TabIndex = 1;
            this.uGroupBoxLaden.Text = "Gespeicherte Filtereinstellungen";
            // 
            // ulvFilter
            // 
            this.ulvFilter.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Single;
            this.ulvFilter.Location = new System.Drawing.Point(10, 22);
            this.ulvFilter.Name = "ulvFilter";
            this.ulvFilter.Size = new System.Drawing.Size(340, 156);
            this.ulvFilter.TabIndex = 0;
            this.ulvFilter.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.ulvFilter.ViewSettingsList.MultiColumn = false;
            // 
            // ubtnLaden
            // 
            this.ubtnLaden.Location = new System.Drawing.Point(10, 184);
            this.ubtnLaden.Name = "ubtnLaden";
            this.ubtnLaden.Size = new System.Drawing.Size(120, 26);
            this.ubtnLaden.TabIndex = 1;
            this.ubtnLaden.Text = "Laden";
            this.ubtnLaden.Click += new System.EventHandler(this.ubtnLaden_Click);
            // 
            // ubtnSchliessen
            // 
            this.ubtnSchliessen.Location = new System.Drawing.Point(252, 358);
            this.ubtnSchliessen.Name = "ubtnSchliessen";
            this.ubtnSchliessen.Size = new System.Drawing.Size(120, 30);
            this.ubtnSchliessen.TabIndex = 2;
            this.ubtnSchliessen.Text = "Schließen";
            this.ubtnSchliessen.Click += new System.EventHandler(this.ubtnSchliessen_Click);
            // 
            // formKABDSQLfilter
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(384, 398);
            this.Controls.Add(this.uGroupBoxSpeichern);
            this.Controls.Add(this.uGroupBoxLaden);
            this.Controls.Add(this.ubtnSchliessen);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formKABDSQLfilter";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Filtereinstellungen";
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxSpeichern)).EndInit();
            this.uGroupBoxSpeichern.ResumeLayout(false);
            this.uGroupBoxSpeichern.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxLaden)).EndInit();
            this.uGroupBoxLaden.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ulvFilter)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxSpeichern;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private System.Windows.Forms.TextBox tbFilterName;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbStandard;
        private Infragistics.Win.Misc.UltraButton ubtnSpeichern;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxLaden;
        private Infragistics.Win.UltraWinListView.UltraListView ulvFilter;
        private Infragistics.Win.Misc.UltraButton ubtnLaden;
        private Infragistics.Win.Misc.UltraButton ubtnSchliessen;
    }
}
