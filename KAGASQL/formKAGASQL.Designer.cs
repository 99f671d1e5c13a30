namespace KAGASQL
{
    partial class formKAGASQL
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
            this.ubtnNeu = new Infragistics.Win.Misc.UltraButton();
            this.ubtnBearbeiten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnOrte = new Infragistics.Win.Misc.UltraButton();
            this.ubtnUmbenennen = new Infragistics.Win.Misc.UltraButton();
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
            // ubtnNeu
            // 
            this.ubtnNeu.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            appearance3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance3.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.Color.White;
            appearance3.ForeColor = System.Drawing.Color.White;
            this.ubtnNeu.Appearance = appearance3;
            this.ubtnNeu.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnNeu.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnNeu.Location = new System.Drawing.Point(12, 590);
            this.ubtnNeu.Name = "ubtnNeu";
            this.ubtnNeu.Size = new System.Drawing.Size(120, 40);
            this.ubtnNeu.TabIndex = 1;
            this.ubtnNeu.Text = "Neu";
            this.ubtnNeu.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnNeu.Click += new System.EventHandler(this.ubtnNeu_Click);
            // 
            // ubtnBearbeiten
            // 
            this.ubtnBearbeiten.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnBearbeiten.Appearance = appearance3;
            this.ubtnBearbeiten.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnBearbeiten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnBearbeiten.Location = new System.Drawing.Point(138, 590);
            this.ubtnBearbeiten.Name = "ubtnBearbeiten";
            this.ubtnBearbeiten.Size = new System.Drawing.Size(120, 40);
            this.ubtnBearbeiten.TabIndex = 2;
            this.ubtnBearbeiten.Text = "Bearbeiten";
            this.ubtnBearbeiten.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnBearbeiten.Click += new System.EventHandler(this.ubtnBearbeiten_Click);
            // 
            // ubtnOrte
            // 
            this.ubtnOrte.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnOrte.Appearance = appearance3;
            this.ubtnOrte.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnOrte.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnOrte.Location = new System.Drawing.Point(264, 590);
            this.ubtnOrte.Name = "ubtnOrte";
            this.ubtnOrte.Size = new System.Drawing.Size(120, 40);
            this.ubtnOrte.TabIndex = 3;
            this.ubtnOrte.Text = "Orte";
            this.ubtnOrte.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnOrte.Click += new System.EventHandler(this.ubtnOrte_Click);
            // 
            // ubtnUmbenennen
            // 
            this.ubtnUmbenennen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnUmbenennen.Appearance = appearance3;
            this.ubtnUmbenennen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnUmbenennen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnUmbenennen.Location = new System.Drawing.Point(390, 590);
            this.ubtnUmbenennen.Name = "ubtnUmbenennen";
            this.ubtnUmbenennen.Size = new System.Drawing.Size(120, 40);
            this.ubtnUmbenennen.TabIndex = 4;
            this.ubtnUmbenennen.Text = "Umbenennen";
            this.ubtnUmbenennen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnUmbenennen.Click += new System.EventHandler(this.ubtnUmbenennen_Click);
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
            this.ubtnUebernehmen.TabIndex = 5;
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
            this.uBtnSchliessen.TabIndex = 6;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // formKAGASQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(850, 649);
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this.ubtnNeu);
            this.Controls.Add(this.ubtnBearbeiten);
            this.Controls.Add(this.ubtnOrte);
            this.Controls.Add(this.ubtnUmbenennen);
            this.Controls.Add(this.ubtnUebernehmen);
            this.Controls.Add(this.uBtnSchliessen);
            this.Name = "formKAGASQL";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Gästekartei";
            this.Shown += new System.EventHandler(this.formKAGASQL_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private Infragistics.Win.Misc.UltraButton ubtnNeu;
        private Infragistics.Win.Misc.UltraButton ubtnBearbeiten;
        private Infragistics.Win.Misc.UltraButton ubtnOrte;
        private Infragistics.Win.Misc.UltraButton ubtnUmbenennen;
        private Infragistics.Win.Misc.UltraButton ubtnUebernehmen;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
    }
}
