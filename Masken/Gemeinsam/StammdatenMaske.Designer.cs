namespace Masken.Gemeinsam
{
    partial class StammdatenMaske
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
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.lblDatensaetze = new System.Windows.Forms.Label();
            this.uBtnNeu = new Infragistics.Win.Misc.UltraButton();
            this.uBtnAendern = new Infragistics.Win.Misc.UltraButton();
            this.uBtnLoeschen = new Infragistics.Win.Misc.UltraButton();
            this.flpKnoepfe = new System.Windows.Forms.FlowLayoutPanel();
            this.uGroupBoxAusgabe = new Infragistics.Win.Misc.UltraGroupBox();
            this.uBtnAusgabe = new Infragistics.Win.Misc.UltraButton();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).BeginInit();
            this.uGroupBoxAusgabe.SuspendLayout();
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
            this.ultraGrid1.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.ultraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.ultraGrid1.DisplayLayout.Override.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains;
            this.ultraGrid1.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            appearance3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance3.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.ForeColor = System.Drawing.Color.White;
            this.ultraGrid1.DisplayLayout.Override.HeaderAppearance = appearance3;
            this.ultraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            appearance4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ultraGrid1.DisplayLayout.Override.RowAlternateAppearance = appearance4;
            this.ultraGrid1.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.AppearancesOnly;
            this.ultraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.ultraGrid1.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ultraGrid1.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both;
            this.ultraGrid1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGrid1.Location = new System.Drawing.Point(16, 16);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(976, 560);
            this.ultraGrid1.TabIndex = 0;
            this.ultraGrid1.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.ultraGrid1_DoubleClickRow);
            this.ultraGrid1.AfterRowFilterChanged += new Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventHandler(this.ultraGrid1_AfterRowFilterChanged);
            // 
            // lblDatensaetze
            // 
            this.lblDatensaetze.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblDatensaetze.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDatensaetze.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.lblDatensaetze.Location = new System.Drawing.Point(16, 580);
            this.lblDatensaetze.Name = "lblDatensaetze";
            this.lblDatensaetze.Size = new System.Drawing.Size(204, 14);
            this.lblDatensaetze.TabIndex = 1;
            // 
            // uBtnNeu
            // 
            this.uBtnNeu.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.uBtnNeu.Appearance = KnopfAppearance();
            this.uBtnNeu.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnNeu.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnNeu.Location = new System.Drawing.Point(16, 605);
            this.uBtnNeu.Name = "uBtnNeu";
            this.uBtnNeu.Size = new System.Drawing.Size(100, 53);
            this.uBtnNeu.TabIndex = 2;
            this.uBtnNeu.Text = "Neu";
            this.uBtnNeu.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnNeu.Click += new System.EventHandler(this.uBtnNeu_Click);
            // 
            // uBtnAendern
            // 
            this.uBtnAendern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.uBtnAendern.Appearance = KnopfAppearance();
            this.uBtnAendern.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnAendern.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnAendern.Location = new System.Drawing.Point(122, 605);
            this.uBtnAendern.Name = "uBtnAendern";
            this.uBtnAendern.Size = new System.Drawing.Size(100, 53);
            this.uBtnAendern.TabIndex = 3;
            this.uBtnAendern.Text = "Ändern";
            this.uBtnAendern.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnAendern.Click += new System.EventHandler(this.uBtnAendern_Click);
            // 
            // uBtnLoeschen
            // 
            this.uBtnLoeschen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.uBtnLoeschen.Appearance = KnopfAppearance();
            this.uBtnLoeschen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnLoeschen.Location = new System.Drawing.Point(228, 605);
            this.uBtnLoeschen.Name = "uBtnLoeschen";
            this.uBtnLoeschen.Size = new System.Drawing.Size(100, 53);
            this.uBtnLoeschen.TabIndex = 4;
            this.uBtnLoeschen.Text = "Löschen";
            this.uBtnLoeschen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnLoeschen.Click += new System.EventHandler(this.uBtnLoeschen_Click);
            // 
            // flpKnoepfe
            // 
            this.flpKnoepfe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.flpKnoepfe.Location = new System.Drawing.Point(334, 602);
            this.flpKnoepfe.Name = "flpKnoepfe";
            this.flpKnoepfe.Size = new System.Drawing.Size(270, 60);
            this.flpKnoepfe.TabIndex = 5;
            // 
            // uGroupBoxAusgabe
            // 
            this.uGroupBoxAusgabe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.uGroupBoxAusgabe.Controls.Add(this.uBtnAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeBildschirm);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeDrucker);
            this.uGroupBoxAusgabe.Location = new System.Drawing.Point(610, 595);
            this.uGroupBoxAusgabe.Name = "uGroupBoxAusgabe";
            this.uGroupBoxAusgabe.Size = new System.Drawing.Size(240, 73);
            this.uGroupBoxAusgabe.TabIndex = 6;
            // 
            // uBtnAusgabe
            // 
            this.uBtnAusgabe.Appearance = KnopfAppearance();
            this.uBtnAusgabe.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnAusgabe.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnAusgabe.Location = new System.Drawing.Point(7, 10);
            this.uBtnAusgabe.Name = "uBtnAusgabe";
            this.uBtnAusgabe.Size = new System.Drawing.Size(120, 53);
            this.uBtnAusgabe.TabIndex = 0;
            this.uBtnAusgabe.Text = "Ausgabe";
            this.uBtnAusgabe.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnAusgabe.Click += new System.EventHandler(this.uBtnAusgabe_Click);
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.AutoSize = true;
            this.rbAusgabeBildschirm.BackColor = System.Drawing.Color.Transparent;
            this.rbAusgabeBildschirm.Checked = true;
            this.rbAusgabeBildschirm.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbAusgabeBildschirm.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(140, 14);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(83, 19);
            this.rbAusgabeBildschirm.TabIndex = 1;
            this.rbAusgabeBildschirm.TabStop = true;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            this.rbAusgabeBildschirm.UseVisualStyleBackColor = false;
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.AutoSize = true;
            this.rbAusgabeDrucker.BackColor = System.Drawing.Color.Transparent;
            this.rbAusgabeDrucker.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbAusgabeDrucker.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(140, 40);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(68, 19);
            this.rbAusgabeDrucker.TabIndex = 2;
            this.rbAusgabeDrucker.Text = "Drucker";
            this.rbAusgabeDrucker.UseVisualStyleBackColor = false;
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            appearance5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance5.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance5.BorderColor = System.Drawing.Color.White;
            appearance5.ForeColor = System.Drawing.Color.White;
            this.uBtnSchliessen.Appearance = appearance5;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSchliessen.Location = new System.Drawing.Point(872, 605);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(120, 53);
            this.uBtnSchliessen.TabIndex = 7;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // StammdatenMaske
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1008, 680);
            this.Controls.Add(this.uBtnSchliessen);
            this.Controls.Add(this.uGroupBoxAusgabe);
            this.Controls.Add(this.flpKnoepfe);
            this.Controls.Add(this.uBtnLoeschen);
            this.Controls.Add(this.uBtnAendern);
            this.Controls.Add(this.uBtnNeu);
            this.Controls.Add(this.lblDatensaetze);
            this.Controls.Add(this.ultraGrid1);
            this.MinimumSize = new System.Drawing.Size(1000, 300);
            this.Name = "StammdatenMaske";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).EndInit();
            this.uGroupBoxAusgabe.ResumeLayout(false);
            this.uGroupBoxAusgabe.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        protected Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private System.Windows.Forms.Label lblDatensaetze;
        private Infragistics.Win.Misc.UltraButton uBtnNeu;
        private Infragistics.Win.Misc.UltraButton uBtnAendern;
        private Infragistics.Win.Misc.UltraButton uBtnLoeschen;
        private System.Windows.Forms.FlowLayoutPanel flpKnoepfe;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxAusgabe;
        private Infragistics.Win.Misc.UltraButton uBtnAusgabe;
        private System.Windows.Forms.RadioButton rbAusgabeBildschirm;
        private System.Windows.Forms.RadioButton rbAusgabeDrucker;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
    }
}
