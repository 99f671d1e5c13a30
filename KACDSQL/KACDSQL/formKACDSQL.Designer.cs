namespace KACDSQL
{
    partial class formKACDSQL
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
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ubtnKopieren = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLoeschen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnUebernehmen = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.ultraGrid1.DisplayLayout.Appearance = appearance1;
            this.ultraGrid1.DisplayLayout.GroupByBox.Hidden = true;
            appearance2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(251)))), ((int)(((byte)(230)))), ((int)(((byte)(148)))));
            appearance2.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(238)))), ((int)(((byte)(149)))), ((int)(((byte)(21)))));
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            this.ultraGrid1.DisplayLayout.Override.ActiveRowAppearance = appearance2;
            this.ultraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.ultraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.ultraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ultraGrid1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGrid1.Location = new System.Drawing.Point(12, 12);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(826, 560);
            this.ultraGrid1.TabIndex = 0;
            this.ultraGrid1.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.ultraGrid1_DoubleClickRow);
            // 
            // ubtnKopieren
            // 
            this.ubtnKopieren.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            appearance3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance3.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.Color.White;
            appearance3.ForeColor = System.Drawing.Color.White;
            this.ubtnKopieren.Appearance = appearance3;
            this.ubtnKopieren.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnKopieren.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnKopieren.Location = new System.Drawing.Point(12, 590);
            this.ubtnKopieren.Name = "ubtnKopieren";
            this.ubtnKopieren.Size = new System.Drawing.Size(120, 40);
            this.ubtnKopieren.TabIndex = 1;
            this.ubtnKopieren.Text = "Kopieren";
            this.ubtnKopieren.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnKopieren.Click += new System.EventHandler(this.ubtnKopieren_Click);
            // 
            // ubtnLoeschen
            // 
            this.ubtnLoeschen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnLoeschen.Appearance = appearance3;
            this.ubtnLoeschen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLoeschen.Location = new System.Drawing.Point(138, 590);
            this.ubtnLoeschen.Name = "ubtnLoeschen";
            this.ubtnLoeschen.Size = new System.Drawing.Size(120, 40);
            this.ubtnLoeschen.TabIndex = 2;
            this.ubtnLoeschen.Text = "Löschen";
            this.ubtnLoeschen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnLoeschen.Click += new System.EventHandler(this.ubtnLoeschen_Click);
            // 
            // ubtnUebernehmen
            // 
            this.ubtnUebernehmen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ubtnUebernehmen.Appearance = appearance3;
            this.ubtnUebernehmen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnUebernehmen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnUebernehmen.Location = new System.Drawing.Point(566, 590);
            this.ubtnUebernehmen.Name = "ubtnUebernehmen";
            this.ubtnUebernehmen.Size = new System.Drawing.Size(120, 40);
            this.ubtnUebernehmen.TabIndex = 3;
            this.ubtnUebernehmen.Text = "Übernehmen";
            this.ubtnUebernehmen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnUebernehmen.Visible = false;
            this.ubtnUebernehmen.Click += new System.EventHandler(this.ubtnUebernehmen_Click);
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            appearance4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance4.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance4.BorderColor = System.Drawing.Color.White;
            appearance4.ForeColor = System.Drawing.Color.White;
            this.uBtnSchliessen.Appearance = appearance4;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSchliessen.Location = new System.Drawing.Point(692, 584);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(146, 53);
            this.uBtnSchliessen.TabIndex = 4;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // formKACDSQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(850, 649);
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this.ubtnKopieren);
            this.Controls.Add(this.ubtnLoeschen);
            this.Controls.Add(this.ubtnUebernehmen);
            this.Controls.Add(this.uBtnSchliessen);
            this.Name = "formKACDSQL";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Chipdetails";
            this.Shown += new System.EventHandler(this.formKACDSQL_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private Infragistics.Win.Misc.UltraButton ubtnKopieren;
        private Infragistics.Win.Misc.UltraButton ubtnLoeschen;
        private Infragistics.Win.Misc.UltraButton ubtnUebernehmen;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
    }
}
