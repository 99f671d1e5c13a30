namespace Masken.Gemeinsam
{
    partial class StammdatenDetails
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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.pnlFelder = new System.Windows.Forms.Panel();
            this.uBtnSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.uBtnAbbrechen = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // pnlFelder
            // 
            this.pnlFelder.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pnlFelder.AutoScroll = true;
            this.pnlFelder.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pnlFelder.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.pnlFelder.Location = new System.Drawing.Point(12, 12);
            this.pnlFelder.Name = "pnlFelder";
            this.pnlFelder.Size = new System.Drawing.Size(480, 460);
            this.pnlFelder.TabIndex = 0;
            // 
            // uBtnSpeichern
            // 
            this.uBtnSpeichern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            this.uBtnSpeichern.Appearance = appearance1;
            this.uBtnSpeichern.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnSpeichern.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSpeichern.Location = new System.Drawing.Point(12, 484);
            this.uBtnSpeichern.Name = "uBtnSpeichern";
            this.uBtnSpeichern.Size = new System.Drawing.Size(120, 53);
            this.uBtnSpeichern.TabIndex = 1;
            this.uBtnSpeichern.Text = "Speichern";
            this.uBtnSpeichern.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSpeichern.Click += new System.EventHandler(this.uBtnSpeichern_Click);
            // 
            // uBtnAbbrechen
            // 
            this.uBtnAbbrechen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            appearance2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance2.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.Color.White;
            appearance2.ForeColor = System.Drawing.Color.White;
            this.uBtnAbbrechen.Appearance = appearance2;
            this.uBtnAbbrechen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnAbbrechen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnAbbrechen.Location = new System.Drawing.Point(372, 484);
            this.uBtnAbbrechen.Name = "uBtnAbbrechen";
            this.uBtnAbbrechen.Size = new System.Drawing.Size(120, 53);
            this.uBtnAbbrechen.TabIndex = 2;
            this.uBtnAbbrechen.Text = "Abbrechen";
            this.uBtnAbbrechen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnAbbrechen.Click += new System.EventHandler(this.uBtnAbbrechen_Click);
            // 
            // StammdatenDetails
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(504, 549);
            this.Controls.Add(this.uBtnAbbrechen);
            this.Controls.Add(this.uBtnSpeichern);
            this.Controls.Add(this.pnlFelder);
            this.MinimizeBox = false;
            this.MaximizeBox = false;
            this.Name = "StammdatenDetails";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlFelder;
        private Infragistics.Win.Misc.UltraButton uBtnSpeichern;
        private Infragistics.Win.Misc.UltraButton uBtnAbbrechen;
    }
}
