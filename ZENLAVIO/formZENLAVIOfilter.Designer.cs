namespace ZENLAVIO
{
    partial class formZENLAVIOfilter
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
            this.lbFilter = new System.Windows.Forms.ListBox();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.tbFiltername = new System.Windows.Forms.TextBox();
            this.btnSpeichern = new System.Windows.Forms.Button();
            this.btnLaden = new System.Windows.Forms.Button();
            this.btnLoeschen = new System.Windows.Forms.Button();
            this.btnAbbrechen = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lbFilter
            // 
            this.lbFilter.Location = new System.Drawing.Point(12, 12);
            this.lbFilter.Name = "lbFilter";
            this.lbFilter.Size = new System.Drawing.Size(260, 200);
            this.lbFilter.TabIndex = 0;
            this.lbFilter.SelectedIndexChanged += new System.EventHandler(this.lbFilter_SelectedIndexChanged);
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(12, 222);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(60, 20);
            this.ultraLabel1.TabIndex = 1;
            this.ultraLabel1.Text = "Name";
            // 
            // tbFiltername
            // 
            this.tbFiltername.Location = new System.Drawing.Point(75, 219);
            this.tbFiltername.Name = "tbFiltername";
            this.tbFiltername.Size = new System.Drawing.Size(197, 21);
            this.tbFiltername.TabIndex = 2;
            this.tbFiltername.MaxLength = 40;
            // 
            // btnSpeichern
            // 
            this.btnSpeichern.Location = new System.Drawing.Point(12, 250);
            this.btnSpeichern.Name = "btnSpeichern";
            this.btnSpeichern.Size = new System.Drawing.Size(125, 35);
            this.btnSpeichern.TabIndex = 3;
            this.btnSpeichern.Text = "Speichern";
            this.btnSpeichern.Click += new System.EventHandler(this.btnSpeichern_Click);
            // 
            // btnLaden
            // 
            this.btnLaden.Location = new System.Drawing.Point(147, 250);
            this.btnLaden.Name = "btnLaden";
            this.btnLaden.Size = new System.Drawing.Size(125, 35);
            this.btnLaden.TabIndex = 4;
            this.btnLaden.Text = "Laden";
            this.btnLaden.Click += new System.EventHandler(this.btnLaden_Click);
            // 
            // btnLoeschen
            // 
            this.btnLoeschen.Location = new System.Drawing.Point(12, 291);
            this.btnLoeschen.Name = "btnLoeschen";
            this.btnLoeschen.Size = new System.Drawing.Size(125, 35);
            this.btnLoeschen.TabIndex = 5;
            this.btnLoeschen.Text = "Löschen";
            this.btnLoeschen.Click += new System.EventHandler(this.btnLoeschen_Click);
            // 
            // btnAbbrechen
            // 
            this.btnAbbrechen.Location = new System.Drawing.Point(147, 291);
            this.btnAbbrechen.Name = "btnAbbrechen";
            this.btnAbbrechen.Size = new System.Drawing.Size(125, 35);
            this.btnAbbrechen.TabIndex = 6;
            this.btnAbbrechen.Text = "Schließen";
            this.btnAbbrechen.Click += new System.EventHandler(this.btnAbbrechen_Click);
            // 
            // formZENLAVIOfilter
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(284, 338);
            this.Controls.Add(this.lbFilter);
            this.Controls.Add(this.ultraLabel1);
            this.Controls.Add(this.tbFiltername);
            this.Controls.Add(this.btnSpeichern);
            this.Controls.Add(this.btnLaden);
            this.Controls.Add(this.btnLoeschen);
            this.Controls.Add(this.btnAbbrechen);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formZENLAVIOfilter";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Filtereinstellungen";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.ListBox lbFilter;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private System.Windows.Forms.TextBox tbFiltername;
        private System.Windows.Forms.Button btnSpeichern;
        private System.Windows.Forms.Button btnLaden;
        private System.Windows.Forms.Button btnLoeschen;
        private System.Windows.Forms.Button btnAbbrechen;
    }
}
