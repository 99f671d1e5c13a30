namespace ReportsAktualisieren
{
    partial class Form1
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

        private void InitializeComponent()
        {
            this.btnStarten = new System.Windows.Forms.Button();
            this.lblAktualisieren = new System.Windows.Forms.Label();
            this.cbBedAbr = new System.Windows.Forms.CheckBox();
            this.lblBedAbr = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // btnStarten
            // 
            this.btnStarten.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnStarten.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.btnStarten.Location = new System.Drawing.Point(152, 106);
            this.btnStarten.Name = "btnStarten";
            this.btnStarten.Size = new System.Drawing.Size(154, 47);
            this.btnStarten.TabIndex = 0;
            this.btnStarten.Text = "Starten";
            this.btnStarten.UseVisualStyleBackColor = true;
            this.btnStarten.Click += new System.EventHandler(this.btnStarten_Click);
            // 
            // lblAktualisieren
            // 
            this.lblAktualisieren.AutoSize = true;
            this.lblAktualisieren.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAktualisieren.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.lblAktualisieren.Location = new System.Drawing.Point(12, 9);
            this.lblAktualisieren.Name = "lblAktualisieren";
            this.lblAktualisieren.Size = new System.Drawing.Size(145, 16);
            this.lblAktualisieren.TabIndex = 2;
            this.lblAktualisieren.Text = "Dictionary auslesen";
            // 
            // cbBedAbr
            // 
            this.cbBedAbr.AutoSize = true;
            this.cbBedAbr.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbBedAbr.Location = new System.Drawing.Point(15, 65);
            this.cbBedAbr.Name = "cbBedAbr";
            this.cbBedAbr.Size = new System.Drawing.Size(433, 20);
            this.cbBedAbr.TabIndex = 1;
            this.cbBedAbr.Text = "BedAbr.MRT von 'WS' in alle WS... Verzeichnisse kopieren";
            this.cbBedAbr.UseVisualStyleBackColor = true;
            // 
            // lblBedAbr
            // 
            this.lblBedAbr.AutoSize = true;
            this.lblBedAbr.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBedAbr.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.lblBedAbr.Location = new System.Drawing.Point(12, 29);
            this.lblBedAbr.Name = "lblBedAbr";
            this.lblBedAbr.Size = new System.Drawing.Size(77, 16);
            this.lblBedAbr.TabIndex = 3;
            this.lblBedAbr.Text = "lblBedAbr";
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(458, 176);
            this.Controls.Add(this.lblBedAbr);
            this.Controls.Add(this.cbBedAbr);
            this.Controls.Add(this.lblAktualisieren);
            this.Controls.Add(this.btnStarten);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Form1";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Reports aktualisieren";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Button btnStarten;
        private System.Windows.Forms.Label lblAktualisieren;
        private System.Windows.Forms.CheckBox cbBedAbr;
        private System.Windows.Forms.Label lblBedAbr;
    }
}
