namespace Tischplan
{
    partial class formTischplanRes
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
            this.ultraGridReservierungen = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnAngekommen = new System.Windows.Forms.Button();
            this.btnSchliessen = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // ultraGridReservierungen
            // 
            this.ultraGridReservierungen.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraGridReservierungen.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGridReservierungen.Location = new System.Drawing.Point(12, 12);
            this.ultraGridReservierungen.Name = "ultraGridReservierungen";
            this.ultraGridReservierungen.Size = new System.Drawing.Size(1000, 220);
            this.ultraGridReservierungen.TabIndex = 0;
            // 
            // btnAngekommen
            // 
            this.btnAngekommen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAngekommen.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnAngekommen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAngekommen.Location = new System.Drawing.Point(732, 242);
            this.btnAngekommen.Name = "btnAngekommen";
            this.btnAngekommen.Size = new System.Drawing.Size(136, 50);
            this.btnAngekommen.TabIndex = 1;
            this.btnAngekommen.Text = "Angekommen";
            this.btnAngekommen.UseVisualStyleBackColor = false;
            this.btnAngekommen.Click += new System.EventHandler(this.btnAngekommen_Click);
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSchliessen.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSchliessen.Location = new System.Drawing.Point(876, 242);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(136, 50);
            this.btnSchliessen.TabIndex = 2;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.UseVisualStyleBackColor = false;
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // formTischplanRes
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnSchliessen;
            this.ClientSize = new System.Drawing.Size(1024, 304);
            this.ControlBox = false;
            this.Controls.Add(this.btnSchliessen);
            this.Controls.Add(this.btnAngekommen);
            this.Controls.Add(this.ultraGridReservierungen);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formTischplanRes";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Reservierungen";
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridReservierungen;
        private System.Windows.Forms.Button btnAngekommen;
        private System.Windows.Forms.Button btnSchliessen;
    }
}
