namespace KassePelrivexBoniersystem.Forms.C_Hilfsprogramme
{
    partial class FrmVerbuchHotel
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmVerbuchHotel));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnVerbuchung = new System.Windows.Forms.Button();
            this.lblTagesdatum = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.mskDatumBis = new System.Windows.Forms.MaskedTextBox();
            this.mskDatumVon = new System.Windows.Forms.MaskedTextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rdErloese = new System.Windows.Forms.RadioButton();
            this.rdFassung = new System.Windows.Forms.RadioButton();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.slResizer1 = new Klik.Windows.Forms.SizeLib.v3.SLResizer(this.components);
            this.groupBox1.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.slResizer1)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.btnClose);
            this.groupBox1.Controls.Add(this.btnVerbuchung);
            this.groupBox1.Controls.Add(this.lblTagesdatum);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.groupBox4);
            this.groupBox1.Controls.Add(this.groupBox2);
            this.groupBox1.Controls.Add(this.textBox1);
            this.groupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 18F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.Location = new System.Drawing.Point(62, 44);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(843, 543);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Verbuchung ins Hoteljournal";
            // 
            // btnClose
            // 
            this.btnClose.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnClose.Location = new System.Drawing.Point(596, 419);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(189, 34);
            this.btnClose.TabIndex = 9;
            this.btnClose.Text = "Schließen";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnVerbuchung
            // 
            this.btnVerbuchung.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnVerbuchung.Location = new System.Drawing.Point(326, 419);
            this.btnVerbuchung.Name = "btnVerbuchung";
            this.btnVerbuchung.Size = new System.Drawing.Size(248, 34);
            this.btnVerbuchung.TabIndex = 7;
            this.btnVerbuchung.Text = "Verbuchung";
            this.btnVerbuchung.UseVisualStyleBackColor = true;
            this.btnVerbuchung.Click += new System.EventHandler(this.btnVerbuchung_Click);
            // 
            // lblTagesdatum
            // 
            this.lblTagesdatum.AutoSize = true;
            this.lblTagesdatum.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTagesdatum.Location = new System.Drawing.Point(144, 426);
            this.lblTagesdatum.Name = "lblTagesdatum";
            this.lblTagesdatum.Size = new System.Drawing.Size(113, 20);
            this.lblTagesdatum.TabIndex = 6;
            this.lblTagesdatum.Text = "Tagesdatum:";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(25, 426);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(113, 20);
            this.label5.TabIndex = 5;
            this.label5.Text = "Tagesdatum:";
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.mskDatumBis);
            this.groupBox4.Controls.Add(this.mskDatumVon);
            this.groupBox4.Controls.Add(this.label3);
            this.groupBox4.Controls.Add(this.label4);
            this.groupBox4.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox4.Location = new System.Drawing.Point(25, 201);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(760, 176);
            this.groupBox4.TabIndex = 0;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Datum";
            // 
            // mskDatumBis
            // 
            this.mskDatumBis.Location = new System.Drawing.Point(89, 93);
            this.mskDatumBis.Mask = "00/00/0000";
            this.mskDatumBis.Name = "mskDatumBis";
            this.mskDatumBis.Size = new System.Drawing.Size(100, 26);
            this.mskDatumBis.TabIndex = 1;
            this.mskDatumBis.ValidatingType = typeof(System.DateTime);
            this.mskDatumBis.Click += new System.EventHandler(this.mskDatumVon_Click);
            this.mskDatumBis.Enter += new System.EventHandler(this.mskDatumVon_Enter);
            // 
            // mskDatumVon
            // 
            this.mskDatumVon.Location = new System.Drawing.Point(89, 53);
            this.mskDatumVon.Mask = "00/00/0000";
            this.mskDatumVon.Name = "mskDatumVon";
            this.mskDatumVon.RejectInputOnFirstFailure = true;
            this.mskDatumVon.Size = new System.Drawing.Size(100, 26);
            this.mskDatumVon.TabIndex = 0;
            this.mskDatumVon.ValidatingType = typeof(System.DateTime);
            this.mskDatumVon.Click += new System.EventHandler(this.mskDatumVon_Click);
            this.mskDatumVon.Enter += new System.EventHandler(this.mskDatumVon_Enter);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(24, 96);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(37, 20);
            this.label3.TabIndex = 3;
            this.label3.Text = "bis:";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(20, 53);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(42, 20);
            this.label4.TabIndex = 2;
            this.label4.Text = "von:";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.rdErloese);
            this.groupBox2.Controls.Add(this.rdFassung);
            this.groupBox2.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox2.Location = new System.Drawing.Point(25, 201);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(222, 176);
            this.groupBox2.TabIndex = 2;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Verbuchungsart";
            this.groupBox2.Visible = false;
            // 
            // rdErloese
            // 
            this.rdErloese.AutoSize = true;
            this.rdErloese.Checked = true;
            this.rdErloese.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdErloese.Location = new System.Drawing.Point(39, 53);
            this.rdErloese.Name = "rdErloese";
            this.rdErloese.Size = new System.Drawing.Size(78, 24);
            this.rdErloese.TabIndex = 1;
            this.rdErloese.TabStop = true;
            this.rdErloese.Text = "Erlöse";
            this.rdErloese.UseVisualStyleBackColor = true;
            // 
            // rdFassung
            // 
            this.rdFassung.AutoSize = true;
            this.rdFassung.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdFassung.Location = new System.Drawing.Point(39, 96);
            this.rdFassung.Name = "rdFassung";
            this.rdFassung.Size = new System.Drawing.Size(96, 24);
            this.rdFassung.TabIndex = 0;
            this.rdFassung.Text = "Fassung";
            this.rdFassung.UseVisualStyleBackColor = true;
            this.rdFassung.Visible = false;
            // 
            // textBox1
            // 
            this.textBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBox1.Location = new System.Drawing.Point(25, 50);
            this.textBox1.Multiline = true;
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            this.textBox1.Size = new System.Drawing.Size(760, 109);
            this.textBox1.TabIndex = 1;
            this.textBox1.Text = resources.GetString("textBox1.Text");
            // 
            // slResizer1
            // 
            this.slResizer1.MainContainer = this;
            this.slResizer1.MainContainerStartSize = new System.Drawing.Size(1022, 766);
            // 
            // FrmVerbuchHotel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1022, 766);
            this.ControlBox = false;
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "FrmVerbuchHotel";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmVerbuchHotel_FormClosing);
            this.Shown += new System.EventHandler(this.frmVerbuchHotel_Shown);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.slResizer1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TextBox textBox1;
        private Klik.Windows.Forms.SizeLib.v3.SLResizer slResizer1;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.MaskedTextBox mskDatumBis;
        private System.Windows.Forms.MaskedTextBox mskDatumVon;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.RadioButton rdErloese;
        private System.Windows.Forms.RadioButton rdFassung;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnVerbuchung;
        private System.Windows.Forms.Label lblTagesdatum;
    }
}
