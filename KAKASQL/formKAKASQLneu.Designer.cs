namespace KAKASQL
{
    partial class formKAKASQLneu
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
            this.lblKurzbezAlt = new System.Windows.Forms.Label();
            this.lblKurzbez = new System.Windows.Forms.Label();
            this.xtbKurzbez = new XTextBox.XTextBox();
            this.lblBezeichnung = new System.Windows.Forms.Label();
            this.tbBezeichnung = new System.Windows.Forms.TextBox();
            this.lblZeile2 = new System.Windows.Forms.Label();
            this.xtbZeile2 = new XTextBox.XTextBox();
            this.ubtnOK = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAbbrechen = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            // 
            // lblKurzbezAlt
            // 
            this.lblKurzbezAlt.AutoSize = true;
            this.lblKurzbezAlt.Location = new System.Drawing.Point(12, 12);
            this.lblKurzbezAlt.Name = "lblKurzbezAlt";
            this.lblKurzbezAlt.Text = "Kopie von Karte";
            // 
            // lblKurzbez
            // 
            this.lblKurzbez.AutoSize = true;
            this.lblKurzbez.Location = new System.Drawing.Point(12, 42);
            this.lblKurzbez.Name = "lblKurzbez";
            this.lblKurzbez.Text = "Kurzbezeichnung";
            // 
            // xtbKurzbez
            // 
            this.xtbKurzbez.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.xtbKurzbez.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbKurzbez.Location = new System.Drawing.Point(130, 39);
            this.xtbKurzbez.MaxLength = 4;
            this.xtbKurzbez.Name = "xtbKurzbez";
            this.xtbKurzbez.Size = new System.Drawing.Size(60, 20);
            this.xtbKurzbez.TabIndex = 1;
            // 
            // lblBezeichnung
            // 
            this.lblBezeichnung.AutoSize = true;
            this.lblBezeichnung.Location = new System.Drawing.Point(12, 70);
            this.lblBezeichnung.Name = "lblBezeichnung";
            this.lblBezeichnung.Text = "Bezeichnung";
            // 
            // tbBezeichnung
            // 
            this.tbBezeichnung.Location = new System.Drawing.Point(130, 67);
            this.tbBezeichnung.MaxLength = 20;
            this.tbBezeichnung.Name = "tbBezeichnung";
            this.tbBezeichnung.Size = new System.Drawing.Size(150, 20);
            this.tbBezeichnung.TabIndex = 2;
            // 
            // lblZeile2
            // 
            this.lblZeile2.AutoSize = true;
            this.lblZeile2.Location = new System.Drawing.Point(12, 98);
            this.lblZeile2.Name = "lblZeile2";
            this.lblZeile2.Text = "Zeile 2";
            // 
            // xtbZeile2
            // 
            this.xtbZeile2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbZeile2.Location = new System.Drawing.Point(130, 95);
            this.xtbZeile2.MaxLength = 2;
            this.xtbZeile2.Name = "xtbZeile2";
            this.xtbZeile2.Size = new System.Drawing.Size(40, 20);
            this.xtbZeile2.TabIndex = 3;
            // 
            // ubtnOK
            // 
            this.ubtnOK.Appearance = appearance1;
            this.ubtnOK.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnOK.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnOK.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnOK.Location = new System.Drawing.Point(12, 135);
            this.ubtnOK.Name = "ubtnOK";
            this.ubtnOK.Size = new System.Drawing.Size(120, 40);
            this.ubtnOK.TabIndex = 4;
            this.ubtnOK.Text = "OK";
            this.ubtnOK.Click += new System.EventHandler(this.ubtnOK_Click);
            // 
            // ubtnAbbrechen
            // 
            this.ubtnAbbrechen.Appearance = appearance1;
            this.ubtnAbbrechen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnAbbrechen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAbbrechen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnAbbrechen.Location = new System.Drawing.Point(160, 135);
            this.ubtnAbbrechen.Name = "ubtnAbbrechen";
            this.ubtnAbbrechen.Size = new System.Drawing.Size(120, 40);
            this.ubtnAbbrechen.TabIndex = 5;
            this.ubtnAbbrechen.Text = "Abbrechen";
            this.ubtnAbbrechen.Click += new System.EventHandler(this.ubtnAbbrechen_Click);
            // 
            // formKAKASQLneu
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(300, 190);
            this.Controls.Add(this.lblKurzbezAlt);
            this.Controls.Add(this.lblKurzbez);
            this.Controls.Add(this.xtbKurzbez);
            this.Controls.Add(this.lblBezeichnung);
            this.Controls.Add(this.tbBezeichnung);
            this.Controls.Add(this.lblZeile2);
            this.Controls.Add(this.xtbZeile2);
            this.Controls.Add(this.ubtnOK);
            this.Controls.Add(this.ubtnAbbrechen);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formKAKASQLneu";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Karte duplizieren";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblKurzbezAlt;
        private System.Windows.Forms.Label lblKurzbez;
        private XTextBox.XTextBox xtbKurzbez;
        private System.Windows.Forms.Label lblBezeichnung;
        private System.Windows.Forms.TextBox tbBezeichnung;
        private System.Windows.Forms.Label lblZeile2;
        private XTextBox.XTextBox xtbZeile2;
        private Infragistics.Win.Misc.UltraButton ubtnOK;
        private Infragistics.Win.Misc.UltraButton ubtnAbbrechen;
    }
}
