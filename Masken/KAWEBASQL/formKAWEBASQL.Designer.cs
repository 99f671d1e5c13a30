namespace KAWEBASQL
{
    partial class formKAWEBASQL
    {
        #region Vom Windows Form-Designer generierter Code

        private void InitializeComponent()
        {
            this.btnSpeichern = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnSpeichern
            // 
            this.btnSpeichern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnSpeichern.Location = new System.Drawing.Point(380, 690);
            this.btnSpeichern.Name = "btnSpeichern";
            this.btnSpeichern.Size = new System.Drawing.Size(170, 30);
            this.btnSpeichern.TabIndex = 11;
            this.btnSpeichern.Text = "Bestand abspeichern";
            this.btnSpeichern.UseVisualStyleBackColor = true;
            this.btnSpeichern.Click += new System.EventHandler(this.btnSpeichern_Click);
            // 
            // formKAWEBASQL
            // 
            this.Controls.Add(this.btnSpeichern);
            this.Controls.SetChildIndex(this.btnSpeichern, 0);
            this.Name = "formKAWEBASQL";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnSpeichern;
    }
}
