namespace KAKASQL
{
    partial class formKAKASQLbs
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.lblKarte = new System.Windows.Forms.Label();
            this.xtbKarte = new XTextBox.XTextBox();
            this.lblArbeitsplatz = new System.Windows.Forms.Label();
            this.xtbArbeitsplatz = new XTextBox.XTextBox();
            this.lblBonsteuerung = new System.Windows.Forms.Label();
            this.xtbBonsteuerung = new XTextBox.XTextBox();
            this.ubtnSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLoeschen = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            this.SuspendLayout();
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.DisplayLayout.GroupByBox.Hidden = true;
            this.ultraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.ultraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.ultraGrid1.Location = new System.Drawing.Point(12, 12);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(456, 300);
            this.ultraGrid1.TabIndex = 0;
            this.ultraGrid1.AfterRowActivate += new System.EventHandler(this.ultraGrid1_AfterRowActivate);
            // 
            // lblKarte
            // 
            this.lblKarte.AutoSize = true;
            this.lblKarte.Location = new System.Drawing.Point(12, 325);
            this.lblKarte.Name = "lblKarte";
            this.lblKarte.Text = "Karte";
            // 
            // xtbKarte
            // 
            this.xtbKarte.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.xtbKarte.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbKarte.Location = new System.Drawing.Point(120, 322);
            this.xtbKarte.MaxLength = 4;
            this.xtbKarte.Name = "xtbKarte";
            this.xtbKarte.Size = new System.Drawing.Size(60, 20);
            this.xtbKarte.TabIndex = 1;
            // 
            // lblArbeitsplatz
            // 
            this.lblArbeitsplatz.AutoSize = true;
            this.lblArbeitsplatz.Location = new System.Drawing.Point(12, 353);
            this.lblArbeitsplatz.Name = "lblArbeitsplatz";
            this.lblArbeitsplatz.Text = "Arbeitsplatz";
            // 
            // xtbArbeitsplatz
            // 
            this.xtbArbeitsplatz.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbArbeitsplatz.Location = new System.Drawing.Point(120, 350);
            this.xtbArbeitsplatz.MaxLength = 3;
            this.xtbArbeitsplatz.Name = "xtbArbeitsplatz";
            this.xtbArbeitsplatz.Size = new System.Drawing.Size(60, 20);
            this.xtbArbeitsplatz.TabIndex = 2;
            // 
            // lblBonsteuerung
            // 
            this.lblBonsteuerung.AutoSize = true;
            this.lblBonsteuerung.Location = new System.Drawing.Point(12, 381);
            this.lblBonsteuerung.Name = "lblBonsteuerung";
            this.lblBonsteuerung.Text = "Bonsteuerung";
            // 
            // xtbBonsteuerung
            // 
            this.xtbBonsteuerung.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBonsteuerung.Location = new System.Drawing.Point(120, 378);
            this.xtbBonsteuerung.MaxLength = 1;
            this.xtbBonsteuerung.Name = "xtbBonsteuerung";
            this.xtbBonsteuerung.Size = new System.Drawing.Size(60, 20);
            this.xtbBonsteuerung.TabIndex = 3;
            // 
            // ubtnSpeichern
            // 
            this.ubtnSpeichern.Appearance = appearance1;
            this.ubtnSpeichern.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnSpeichern.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnSpeichern.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnSpeichern.Location = new System.Drawing.Point(12, 425);
            this.ubtnSpeichern.Name = "ubtnSpeichern";
            this.ubtnSpeichern.Size = new System.Drawing.Size(120, 40);
            this.ubtnSpeichern.TabIndex = 4;
            this.ubtnSpeichern.Text = "Speichern";
            this.ubtnSpeichern.Click += new System.EventHandler(this.ubtnSpeichern_Click);
            // 
            // ubtnLoeschen
            // 
            this.ubtnLoeschen.Appearance = appearance1;
            this.ubtnLoeschen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLoeschen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnLoeschen.Location = new System.Drawing.Point(138, 425);
            this.ubtnLoeschen.Name = "ubtnLoeschen";
            this.ubtnLoeschen.Size = new System.Drawing.Size(120, 40);
            this.ubtnLoeschen.TabIndex = 5;
            this.ubtnLoeschen.Text = "Löschen";
            this.ubtnLoeschen.Click += new System.EventHandler(this.ubtnLoeschen_Click);
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Appearance = appearance1;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Location = new System.Drawing.Point(348, 425);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(120, 40);
            this.uBtnSchliessen.TabIndex = 6;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // formKAKASQLbs
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(480, 480);
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this.lblKarte);
            this.Controls.Add(this.xtbKarte);
            this.Controls.Add(this.lblArbeitsplatz);
            this.Controls.Add(this.xtbArbeitsplatz);
            this.Controls.Add(this.lblBonsteuerung);
            this.Controls.Add(this.xtbBonsteuerung);
            this.Controls.Add(this.ubtnSpeichern);
            this.Controls.Add(this.ubtnLoeschen);
            this.Controls.Add(this.uBtnSchliessen);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formKAKASQLbs";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Verknüpfung Karte und Bonsteuerung";
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private System.Windows.Forms.Label lblKarte;
        private XTextBox.XTextBox xtbKarte;
        private System.Windows.Forms.Label lblArbeitsplatz;
        private XTextBox.XTextBox xtbArbeitsplatz;
        private System.Windows.Forms.Label lblBonsteuerung;
        private XTextBox.XTextBox xtbBonsteuerung;
        private Infragistics.Win.Misc.UltraButton ubtnSpeichern;
        private Infragistics.Win.Misc.UltraButton ubtnLoeschen;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
    }
}
