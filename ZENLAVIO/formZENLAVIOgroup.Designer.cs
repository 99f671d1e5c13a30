namespace ZENLAVIO
{
    partial class formZENLAVIOgroup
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
            this.lblInfo = new System.Windows.Forms.Label();
            this.clbGruppierung = new System.Windows.Forms.CheckedListBox();
            this.btnHoch = new System.Windows.Forms.Button();
            this.btnRunter = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnAbbrechen = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblInfo
            // 
            this.lblInfo.Location = new System.Drawing.Point(12, 9);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new System.Drawing.Size(260, 30);
            this.lblInfo.TabIndex = 0;
            this.lblInfo.Text = "Kriterien ankreuzen; die Reihenfolge bestimmt die Gruppierung.";
            // 
            // clbGruppierung
            // 
            this.clbGruppierung.Location = new System.Drawing.Point(12, 42);
            this.clbGruppierung.Name = "clbGruppierung";
            this.clbGruppierung.Size = new System.Drawing.Size(200, 220);
            this.clbGruppierung.TabIndex = 1;
            this.clbGruppierung.CheckOnClick = true;
            // 
            // btnHoch
            // 
            this.btnHoch.Location = new System.Drawing.Point(220, 42);
            this.btnHoch.Name = "btnHoch";
            this.btnHoch.Size = new System.Drawing.Size(60, 30);
            this.btnHoch.TabIndex = 2;
            this.btnHoch.Text = "Hoch";
            this.btnHoch.Click += new System.EventHandler(this.btnHoch_Click);
            // 
            // btnRunter
            // 
            this.btnRunter.Location = new System.Drawing.Point(220, 78);
            this.btnRunter.Name = "btnRunter";
            this.btnRunter.Size = new System.Drawing.Size(60, 30);
            this.btnRunter.TabIndex = 3;
            this.btnRunter.Text = "Runter";
            this.btnRunter.Click += new System.EventHandler(this.btnRunter_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(12, 272);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(130, 35);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            // 
            // btnAbbrechen
            // 
            this.btnAbbrechen.Location = new System.Drawing.Point(150, 272);
            this.btnAbbrechen.Name = "btnAbbrechen";
            this.btnAbbrechen.Size = new System.Drawing.Size(130, 35);
            this.btnAbbrechen.TabIndex = 5;
            this.btnAbbrechen.Text = "Abbrechen";
            this.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            // 
            // formZENLAVIOgroup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(292, 319);
            this.Controls.Add(this.lblInfo);
            this.Controls.Add(this.clbGruppierung);
            this.Controls.Add(this.btnHoch);
            this.Controls.Add(this.btnRunter);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnAbbrechen);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formZENLAVIOgroup";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Gruppierung";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnAbbrechen;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label lblInfo;
        private System.Windows.Forms.CheckedListBox clbGruppierung;
        private System.Windows.Forms.Button btnHoch;
        private System.Windows.Forms.Button btnRunter;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnAbbrechen;
    }
}
