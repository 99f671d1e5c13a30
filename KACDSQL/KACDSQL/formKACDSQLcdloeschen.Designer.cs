using Pervasive.Data.SqlClient;
namespace KACDSQL
{
    partial class formKACDSQLcdloeschen
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.ubtnLoeschen = new Infragistics.Win.Misc.UltraButton();
            this.ulblLoeschen = new Infragistics.Win.Misc.UltraLabel();
            this.xtbChipVon = new XTextBox.XTextBox();
            this.xtbChipBis = new XTextBox.XTextBox();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraProgressBar1 = new Infragistics.Win.UltraWinProgressBar.UltraProgressBar();
            this.SuspendLayout();
            // 
            // ubtnLoeschen
            // 
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            this.ubtnLoeschen.Appearance = appearance1;
            this.ubtnLoeschen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonButton;
            this.ubtnLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Regular | System.Drawing.FontStyle.Bold))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            appearance2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance2.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(251)))), ((int)(((byte)(230)))), ((int)(((byte)(148)))));
            appearance2.BorderColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(238)))), ((int)(((byte)(149)))), ((int)(((byte)(21)))));
            this.ubtnLoeschen.HotTrackAppearance = appearance2;
            this.ubtnLoeschen.Location = new System.Drawing.Point(141, 128);
            this.ubtnLoeschen.Name = "ubtnLoeschen";
            this.ubtnLoeschen.Size = new System.Drawing.Size(133, 35);
            this.ubtnLoeschen.TabIndex = 2;
            this.ubtnLoeschen.Text = "Löschen";
            this.ubtnLoeschen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnLoeschen.Click += new System.EventHandler(this.ubtnLoeschen_Click);
            // 
            // ulblLoeschen
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            appearance3.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.ulblLoeschen.Appearance = appearance3;
            this.ulblLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblLoeschen.Location = new System.Drawing.Point(12, 12);
            this.ulblLoeschen.Name = "ulblLoeschen";
            this.ulblLoeschen.Size = new System.Drawing.Size(401, 43);
            this.ulblLoeschen.TabIndex = 4;
            this.ulblLoeschen.Text = "Chipdetails löschen:";
            // 
            // xtbChipVon
            // 
            this.xtbChipVon.AcceptMinus = false;
            this.xtbChipVon.AcceptSpaces = false;
            this.xtbChipVon.BackColor = System.Drawing.SystemColors.Window;
            this.xtbChipVon.DigitsDecimal = 0;
            this.xtbChipVon.DigitsPredecimal = 9;
            this.xtbChipVon.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.xtbChipVon.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.xtbChipVon.InsertMode = XTextBox.XTextBox.enumInsertMode.FIX;
            this.xtbChipVon.Location = new System.Drawing.Point(60, 61);
            this.xtbChipVon.MaxLength = 0;
            this.xtbChipVon.Name = "xtbChipVon";
            this.xtbChipVon.NumericAcceptStringEmpty = false;
            this.xtbChipVon.ShortcutsEnabled = false;
            this.xtbChipVon.ShowGroupSeparator = true;
            this.xtbChipVon.Size = new System.Drawing.Size(132, 26);
            this.xtbChipVon.Suppress_0_Values = false;
            this.xtbChipVon.TabIndex = 0;
            this.xtbChipVon.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.xtbChipVon.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tb_KeyDown);
            this.xtbChipVon.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbChipVon.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbChipVon.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbChipVon.Leave += new System.EventHandler(this.textBox_Leave);
            // 
            // xtbChipBis
            // 
            this.xtbChipBis.AcceptMinus = false;
            this.xtbChipBis.AcceptSpaces = false;
            this.xtbChipBis.BackColor = System.Drawing.SystemColors.Window;
            this.xtbChipBis.DigitsDecimal = 0;
            this.xtbChipBis.DigitsPredecimal = 9;
            this.xtbChipBis.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.xtbChipBis.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.xtbChipBis.InsertMode = XTextBox.XTextBox.enumInsertMode.FIX;
            this.xtbChipBis.Location = new System.Drawing.Point(222, 61);
            this.xtbChipBis.MaxLength = 0;
            this.xtbChipBis.Name = "xtbChipBis";
            this.xtbChipBis.NumericAcceptStringEmpty = false;
            this.xtbChipBis.ShortcutsEnabled = false;
            this.xtbChipBis.ShowGroupSeparator = true;
            this.xtbChipBis.Size = new System.Drawing.Size(132, 26);
            this.xtbChipBis.Suppress_0_Values = false;
            this.xtbChipBis.TabIndex = 1;
            this.xtbChipBis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.xtbChipBis.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tb_KeyDown);
            this.xtbChipBis.MouseUp += new System.Windows.Forms.MouseEventHandler(this.textBox_MouseUp);
            this.xtbChipBis.Enter += new System.EventHandler(this.textBox_Enter);
            this.xtbChipBis.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBox_KeyUp);
            this.xtbChipBis.Leave += new System.EventHandler(this.textBox_Leave);
            // 
            // ultraLabel1
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            appearance4.TextHAlignAsString = "Center";
            this.ultraLabel1.Appearance = appearance4;
            this.ultraLabel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel1.Location = new System.Drawing.Point(197, 64);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(18, 23);
            this.ultraLabel1.TabIndex = 5;
            this.ultraLabel1.Text = "-";
            // 
            // ultraProgressBar1
            // 
            this.ultraProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched;
            this.ultraProgressBar1.Location = new System.Drawing.Point(60, 100);
            this.ultraProgressBar1.Name = "ultraProgressBar1";
            this.ultraProgressBar1.Size = new System.Drawing.Size(295, 15);
            this.ultraProgressBar1.Step = 5;
            this.ultraProgressBar1.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous;
            this.ultraProgressBar1.TabIndex = 23;
            this.ultraProgressBar1.Text = "[Formatted]";
            this.ultraProgressBar1.TextVisible = false;
            // 
            // formKACDSQLcdloeschen
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(415, 184);
            this.Controls.Add(this.ultraProgressBar1);
            this.Controls.Add(this.ultraLabel1);
            this.Controls.Add(this.xtbChipBis);
            this.Controls.Add(this.xtbChipVon);
            this.Controls.Add(this.ulblLoeschen);
            this.Controls.Add(this.ubtnLoeschen);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formKACDSQLcdloeschen";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Chipdetails löschen";
            this.Load += new System.EventHandler(this.formKACDSQLcdloeschen_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// Globale Variablen
        /// </summary>
        public bool bRefresh = false;
        private string sSQL;
        private PsqlCommand cmd;
        private PsqlDataReader _dr;

        private Infragistics.Win.Misc.UltraButton ubtnLoeschen;
        private Infragistics.Win.Misc.UltraLabel ulblLoeschen;
        private XTextBox.XTextBox xtbChipVon;
        private XTextBox.XTextBox xtbChipBis;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinProgressBar.UltraProgressBar ultraProgressBar1;
        private bool bAlreadyFocused;
    }
}
