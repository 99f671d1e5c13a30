namespace KABDSQL
{
    partial class formColumnChooser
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
            this.ulvSpalten = new Infragistics.Win.UltraWinListView.UltraListView();
            this.ubtnOK = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.ulvSpalten)).BeginInit();
            this.SuspendLayout();
            // 
            // ulvSpalten
            // 
            this.ulvSpalten.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ulvSpalten.Location = new System.Drawing.Point(0, 0);
            this.ulvSpalten.Name = "ulvSpalten";
            this.ulvSpalten.Size = new System.Drawing.Size(244, 326);
            this.ulvSpalten.TabIndex = 0;
            this.ulvSpalten.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.ulvSpalten.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
            this.ulvSpalten.ViewSettingsList.MultiColumn = false;
            this.ulvSpalten.ItemCheckStateChanged += new Infragistics.Win.UltraWinListView.ItemCheckStateChangedEventHandler(this.ulvSpalten_ItemCheckStateChanged);
            // 
            // ubtnOK
            // 
            this.ubtnOK.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ubtnOK.Location = new System.Drawing.Point(0, 326);
            this.ubtnOK.Name = "ubtnOK";
            this.ubtnOK.Size = new System.Drawing.Size(244, 35);
            this.ubtnOK.TabIndex = 1;
            this.ubtnOK.Text = "OK";
            this.ubtnOK.Click += new System.EventHandler(this.ubtnOK_Click);
            // 
            // formColumnChooser
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(244, 361);
            this.Controls.Add(this.ulvSpalten);
            this.Controls.Add(this.ubtnOK);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formColumnChooser";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Spalten-Auswahl";
            ((System.ComponentModel.ISupportInitialize)(this.ulvSpalten)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.UltraWinListView.UltraListView ulvSpalten;
        private Infragistics.Win.Misc.UltraButton ubtnOK;
    }
}
