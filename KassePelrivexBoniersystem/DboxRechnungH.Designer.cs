namespace KassePelrivexBoniersystem
{
    partial class DboxRechnungH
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
            this.components = new System.ComponentModel.Container();
            this.btnZ1 = new System.Windows.Forms.Button();
            this.btnZ2 = new System.Windows.Forms.Button();
            this.btnZ3 = new System.Windows.Forms.Button();
            this.btnZ4 = new System.Windows.Forms.Button();
            this.btnAndereZa = new System.Windows.Forms.Button();
            this.btnSammelre = new System.Windows.Forms.Button();
            this.btnZimmer = new System.Windows.Forms.Button();
            this.btnRabatt = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnFormular = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.rdkeinForm = new System.Windows.Forms.RadioButton();
            this.rdForm4 = new System.Windows.Forms.RadioButton();
            this.rdForm3 = new System.Windows.Forms.RadioButton();
            this.rdForm2 = new System.Windows.Forms.RadioButton();
            this.rdForm1 = new System.Windows.Forms.RadioButton();
            this.label1 = new System.Windows.Forms.Label();
            this.pnZahlung = new System.Windows.Forms.Panel();
            this.btnChip = new System.Windows.Forms.Button();
            this.chkMwst = new System.Windows.Forms.CheckBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnIntern = new System.Windows.Forms.Button();
            this.lblBetrag = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.lblGaname = new System.Windows.Forms.Label();
            this.lblRetr = new System.Windows.Forms.Label();
            this.lblTisch = new System.Windows.Forms.Label();
            this.btnAdresse = new System.Windows.Forms.Button();
            this.btnAlleReBar = new System.Windows.Forms.Button();
            this.slResizer1 = new Klik.Windows.Forms.SizeLib.v3.SLResizer(this.components);
            this.pnFormular.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.pnZahlung.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.slResizer1)).BeginInit();
            this.SuspendLayout();
            // 
            // btnZ1
            // 
            this.btnZ1.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnZ1.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnZ1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnZ1.Location = new System.Drawing.Point(3, 38);
            this.btnZ1.Name = "btnZ1";
            this.btnZ1.Size = new System.Drawing.Size(220, 68);
            this.btnZ1.TabIndex = 0;
            this.btnZ1.UseVisualStyleBackColor = false;
            this.btnZ1.Click += new System.EventHandler(this.btnZ1_Click);
            // 
            // btnZ2
            // 
            this.btnZ2.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnZ2.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnZ2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnZ2.Location = new System.Drawing.Point(229, 38);
            this.btnZ2.Name = "btnZ2";
            this.btnZ2.Size = new System.Drawing.Size(220, 68);
            this.btnZ2.TabIndex = 21;
            this.btnZ2.UseVisualStyleBackColor = false;
            this.btnZ2.Click += new System.EventHandler(this.btnZ2_Click);
            // 
            // btnZ3
            // 
            this.btnZ3.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnZ3.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnZ3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnZ3.Location = new System.Drawing.Point(3, 108);
            this.btnZ3.Name = "btnZ3";
            this.btnZ3.Size = new System.Drawing.Size(220, 68);
            this.btnZ3.TabIndex = 22;
            this.btnZ3.UseVisualStyleBackColor = false;
            this.btnZ3.Click += new System.EventHandler(this.btnZ3_Click);
            // 
            // btnZ4
            // 
            this.btnZ4.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnZ4.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnZ4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnZ4.Location = new System.Drawing.Point(229, 108);
            this.btnZ4.Name = "btnZ4";
            this.btnZ4.Size = new System.Drawing.Size(220, 68);
            this.btnZ4.TabIndex = 23;
            this.btnZ4.UseVisualStyleBackColor = false;
            this.btnZ4.Click += new System.EventHandler(this.btnZ4_Click);
            // 
            // btnAndereZa
            // 
            this.btnAndereZa.BackColor = System.Drawing.Color.Bisque;
            this.btnAndereZa.Font = new System.Drawing.Font("Microsoft Sans Serif", 21.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAndereZa.Location = new System.Drawing.Point(3, 283);
            this.btnAndereZa.Name = "btnAndereZa";
            this.btnAndereZa.Size = new System.Drawing.Size(428, 68);
            this.btnAndereZa.TabIndex = 24;
            this.btnAndereZa.Text = "Div. Zahlungsarten";
            this.btnAndereZa.UseVisualStyleBackColor = false;
            this.btnAndereZa.Click += new System.EventHandler(this.btnAndereZa_Click);
            // 
            // btnSammelre
            // 
            this.btnSammelre.BackColor = System.Drawing.Color.Bisque;
            this.btnSammelre.Font = new System.Drawing.Font("Microsoft Sans Serif", 21.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSammelre.Location = new System.Drawing.Point(3, 357);
            this.btnSammelre.Name = "btnSammelre";
            this.btnSammelre.Size = new System.Drawing.Size(428, 68);
            this.btnSammelre.TabIndex = 25;
            this.btnSammelre.Text = "Sammelrechnung";
            this.btnSammelre.UseVisualStyleBackColor = false;
            this.btnSammelre.Click += new System.EventHandler(this.btnSammelre_Click);
            // 
            // btnZimmer
            // 
            this.btnZimmer.BackColor = System.Drawing.Color.Bisque;
            this.btnZimmer.Font = new System.Drawing.Font("Microsoft Sans Serif", 21.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnZimmer.Location = new System.Drawing.Point(3, 430);
            this.btnZimmer.Name = "btnZimmer";
            this.btnZimmer.Size = new System.Drawing.Size(428, 68);
            this.btnZimmer.TabIndex = 26;
            this.btnZimmer.Text = "Zimmer ausw./entf";
            this.btnZimmer.UseVisualStyleBackColor = false;
            this.btnZimmer.Click += new System.EventHandler(this.btnZimmer_Click);
            // 
            // btnRabatt
            // 
            this.btnRabatt.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnRabatt.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnRabatt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnRabatt.Location = new System.Drawing.Point(19, 669);
            this.btnRabatt.Name = "btnRabatt";
            this.btnRabatt.Size = new System.Drawing.Size(194, 68);
            this.btnRabatt.TabIndex = 27;
            this.btnRabatt.Text = "Rabatt";
            this.btnRabatt.UseVisualStyleBackColor = false;
            this.btnRabatt.Click += new System.EventHandler(this.btnRabatt_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnCancel.Location = new System.Drawing.Point(559, 669);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(225, 68);
            this.btnCancel.TabIndex = 28;
            this.btnCancel.Text = "Abbrechen";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnFormular
            // 
            this.pnFormular.Controls.Add(this.groupBox1);
            this.pnFormular.Location = new System.Drawing.Point(19, 60);
            this.pnFormular.Name = "pnFormular";
            this.pnFormular.Size = new System.Drawing.Size(305, 246);
            this.pnFormular.TabIndex = 29;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.rdkeinForm);
            this.groupBox1.Controls.Add(this.rdForm4);
            this.groupBox1.Controls.Add(this.rdForm3);
            this.groupBox1.Controls.Add(this.rdForm2);
            this.groupBox1.Controls.Add(this.rdForm1);
            this.groupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.Location = new System.Drawing.Point(10, 8);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(277, 235);
            this.groupBox1.TabIndex = 5;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Formulare";
            // 
            // rdkeinForm
            // 
            this.rdkeinForm.AutoSize = true;
            this.rdkeinForm.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdkeinForm.Location = new System.Drawing.Point(22, 184);
            this.rdkeinForm.Name = "rdkeinForm";
            this.rdkeinForm.Size = new System.Drawing.Size(250, 41);
            this.rdkeinForm.TabIndex = 4;
            this.rdkeinForm.TabStop = true;
            this.rdkeinForm.Tag = "0";
            this.rdkeinForm.Text = "kein Ausdruck";
            this.rdkeinForm.UseVisualStyleBackColor = true;
            this.rdkeinForm.CheckedChanged += new System.EventHandler(this.rdForm1_CheckedChanged);
            // 
            // rdForm4
            // 
            this.rdForm4.AutoSize = true;
            this.rdForm4.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdForm4.Location = new System.Drawing.Point(22, 143);
            this.rdForm4.Name = "rdForm4";
            this.rdForm4.Size = new System.Drawing.Size(203, 41);
            this.rdForm4.TabIndex = 3;
            this.rdForm4.TabStop = true;
            this.rdForm4.Tag = "4";
            this.rdForm4.Text = "Formular-4";
            this.rdForm4.UseVisualStyleBackColor = true;
            this.rdForm4.CheckedChanged += new System.EventHandler(this.rdForm1_CheckedChanged);
            // 
            // rdForm3
            // 
            this.rdForm3.AutoSize = true;
            this.rdForm3.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdForm3.Location = new System.Drawing.Point(22, 102);
            this.rdForm3.Name = "rdForm3";
            this.rdForm3.Size = new System.Drawing.Size(203, 41);
            this.rdForm3.TabIndex = 2;
            this.rdForm3.TabStop = true;
            this.rdForm3.Tag = "3";
            this.rdForm3.Text = "Formular-3";
            this.rdForm3.UseVisualStyleBackColor = true;
            this.rdForm3.CheckedChanged += new System.EventHandler(this.rdForm1_CheckedChanged);
            // 
            // rdForm2
            // 
            this.rdForm2.AutoSize = true;
            this.rdForm2.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdForm2.Location = new System.Drawing.Point(22, 61);
            this.rdForm2.Name = "rdForm2";
            this.rdForm2.Size = new System.Drawing.Size(203, 41);
            this.rdForm2.TabIndex = 1;
            this.rdForm2.TabStop = true;
            this.rdForm2.Tag = "2";
            this.rdForm2.Text = "Formular-2";
            this.rdForm2.UseVisualStyleBackColor = true;
            this.rdForm2.CheckedChanged += new System.EventHandler(this.rdForm1_CheckedChanged);
            // 
            // rdForm1
            // 
            this.rdForm1.AutoSize = true;
            this.rdForm1.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdForm1.Location = new System.Drawing.Point(22, 20);
            this.rdForm1.Name = "rdForm1";
            this.rdForm1.Size = new System.Drawing.Size(201, 41);
            this.rdForm1.TabIndex = 0;
            this.rdForm1.TabStop = true;
            this.rdForm1.Tag = "1";
            this.rdForm1.Text = "Formular-1";
            this.rdForm1.UseVisualStyleBackColor = true;
            this.rdForm1.CheckedChanged += new System.EventHandler(this.rdForm1_CheckedChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(467, 68);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(110, 20);
            this.label1.TabIndex = 30;
            this.label1.Text = "Zahlungsart:";
            // 
            // pnZahlung
            // 
            this.pnZahlung.Controls.Add(this.btnChip);
            this.pnZahlung.Controls.Add(this.chkMwst);
            this.pnZahlung.Controls.Add(this.label2);
            this.pnZahlung.Controls.Add(this.btnIntern);
            this.pnZahlung.Controls.Add(this.lblBetrag);
            this.pnZahlung.Controls.Add(this.btnZimmer);
            this.pnZahlung.Controls.Add(this.btnSammelre);
            this.pnZahlung.Controls.Add(this.btnAndereZa);
            this.pnZahlung.Controls.Add(this.btnZ4);
            this.pnZahlung.Controls.Add(this.btnZ3);
            this.pnZahlung.Controls.Add(this.btnZ2);
            this.pnZahlung.Controls.Add(this.btnZ1);
            this.pnZahlung.Location = new System.Drawing.Point(330, 60);
            this.pnZahlung.Name = "pnZahlung";
            this.pnZahlung.Size = new System.Drawing.Size(454, 583);
            this.pnZahlung.TabIndex = 31;
            // 
            // btnChip
            // 
            this.btnChip.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnChip.Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnChip.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnChip.Location = new System.Drawing.Point(229, 178);
            this.btnChip.Name = "btnChip";
            this.btnChip.Size = new System.Drawing.Size(220, 68);
            this.btnChip.TabIndex = 32;
            this.btnChip.UseVisualStyleBackColor = false;
            this.btnChip.Visible = false;
            this.btnChip.Click += new System.EventHandler(this.btnChip_Click);
            // 
            // chkMwst
            // 
            this.chkMwst.AutoSize = true;
            this.chkMwst.Font = new System.Drawing.Font("Microsoft Sans Serif", 18F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkMwst.Location = new System.Drawing.Point(15, 249);
            this.chkMwst.Name = "chkMwst";
            this.chkMwst.Size = new System.Drawing.Size(236, 33);
            this.chkMwst.TabIndex = 31;
            this.chkMwst.Text = "MWST-Rechnung";
            this.chkMwst.UseVisualStyleBackColor = true;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.ForeColor = System.Drawing.Color.Green;
            this.label2.Location = new System.Drawing.Point(39, 8);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(204, 25);
            this.label2.TabIndex = 30;
            this.label2.Text = "Rechnungsbetrag:";
            // 
            // btnIntern
            // 
            this.btnIntern.BackColor = System.Drawing.Color.Bisque;
            this.btnIntern.Font = new System.Drawing.Font("Microsoft Sans Serif", 21.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnIntern.Location = new System.Drawing.Point(3, 504);
            this.btnIntern.Name = "btnIntern";
            this.btnIntern.Size = new System.Drawing.Size(428, 68);
            this.btnIntern.TabIndex = 26;
            this.btnIntern.Text = "Umbuchen auf Int. Konto";
            this.btnIntern.UseVisualStyleBackColor = false;
            this.btnIntern.Click += new System.EventHandler(this.btnIntern_Click);
            // 
            // lblBetrag
            // 
            this.lblBetrag.AutoSize = true;
            this.lblBetrag.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBetrag.ForeColor = System.Drawing.Color.Green;
            this.lblBetrag.Location = new System.Drawing.Point(249, 8);
            this.lblBetrag.Name = "lblBetrag";
            this.lblBetrag.Size = new System.Drawing.Size(76, 25);
            this.lblBetrag.TabIndex = 29;
            this.lblBetrag.Text = "label2";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.lblGaname);
            this.panel3.Controls.Add(this.lblRetr);
            this.panel3.Controls.Add(this.lblTisch);
            this.panel3.Controls.Add(this.btnAdresse);
            this.panel3.Location = new System.Drawing.Point(22, 312);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(302, 331);
            this.panel3.TabIndex = 32;
            // 
            // lblGaname
            // 
            this.lblGaname.AutoSize = true;
            this.lblGaname.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGaname.ForeColor = System.Drawing.Color.Red;
            this.lblGaname.Location = new System.Drawing.Point(15, 223);
            this.lblGaname.Name = "lblGaname";
            this.lblGaname.Size = new System.Drawing.Size(132, 31);
            this.lblGaname.TabIndex = 35;
            this.lblGaname.Text = "Ganame:";
            // 
            // lblRetr
            // 
            this.lblRetr.AutoSize = true;
            this.lblRetr.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblRetr.ForeColor = System.Drawing.Color.Red;
            this.lblRetr.Location = new System.Drawing.Point(15, 186);
            this.lblRetr.Name = "lblRetr";
            this.lblRetr.Size = new System.Drawing.Size(79, 31);
            this.lblRetr.TabIndex = 34;
            this.lblRetr.Text = "Retr:";
            // 
            // lblTisch
            // 
            this.lblTisch.AutoSize = true;
            this.lblTisch.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTisch.ForeColor = System.Drawing.Color.Red;
            this.lblTisch.Location = new System.Drawing.Point(15, 149);
            this.lblTisch.Name = "lblTisch";
            this.lblTisch.Size = new System.Drawing.Size(94, 31);
            this.lblTisch.TabIndex = 33;
            this.lblTisch.Text = "Tisch:";
            // 
            // btnAdresse
            // 
            this.btnAdresse.BackColor = System.Drawing.Color.Bisque;
            this.btnAdresse.Font = new System.Drawing.Font("Microsoft Sans Serif", 21.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAdresse.Location = new System.Drawing.Point(0, 31);
            this.btnAdresse.Name = "btnAdresse";
            this.btnAdresse.Size = new System.Drawing.Size(292, 68);
            this.btnAdresse.TabIndex = 25;
            this.btnAdresse.Text = "Adresseingabe";
            this.btnAdresse.UseVisualStyleBackColor = false;
            this.btnAdresse.Click += new System.EventHandler(this.btnAdresse_Click);
            // 
            // btnAlleReBar
            // 
            this.btnAlleReBar.BackColor = System.Drawing.Color.Bisque;
            this.btnAlleReBar.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAlleReBar.Location = new System.Drawing.Point(233, 669);
            this.btnAlleReBar.Name = "btnAlleReBar";
            this.btnAlleReBar.Size = new System.Drawing.Size(307, 68);
            this.btnAlleReBar.TabIndex = 33;
            this.btnAlleReBar.Text = "Alle Rechnungen";
            this.btnAlleReBar.UseVisualStyleBackColor = false;
            this.btnAlleReBar.Click += new System.EventHandler(this.btnAlleReBar_Click);
            // 
            // slResizer1
            // 
            this.slResizer1.MainContainer = this;
            this.slResizer1.MainContainerStartSize = new System.Drawing.Size(788, 768);
            // 
            // DboxRechnungH
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.LightGray;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(788, 768);
            this.ControlBox = false;
            this.Controls.Add(this.btnAlleReBar);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.pnZahlung);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.pnFormular);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnRabatt);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "DboxRechnungH";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Activated += new System.EventHandler(this.DboxRechnung_Activated);
            this.Deactivate += new System.EventHandler(this.DboxRechnung_Deactivate);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DboxRechnung_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.DboxRechnung_FormClosed);
            this.Load += new System.EventHandler(this.DboxRechnung_Load);
            this.Shown += new System.EventHandler(this.DboxRechnung_Shown);
            this.pnFormular.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.pnZahlung.ResumeLayout(false);
            this.pnZahlung.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.slResizer1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnZ1;
        private System.Windows.Forms.Button btnZ2;
        private System.Windows.Forms.Button btnZ3;
        private System.Windows.Forms.Button btnZ4;
        private System.Windows.Forms.Button btnAndereZa;
        private System.Windows.Forms.Button btnSammelre;
        private System.Windows.Forms.Button btnZimmer;
        private System.Windows.Forms.Button btnRabatt;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnFormular;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel pnZahlung;
        private System.Windows.Forms.Label lblBetrag;
        private System.Windows.Forms.Button btnIntern;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Button btnAdresse;
        private System.Windows.Forms.Label lblRetr;
        private System.Windows.Forms.Label lblTisch;
        private System.Windows.Forms.Button btnAlleReBar;
        private System.Windows.Forms.Label lblGaname;
        private System.Windows.Forms.CheckBox chkMwst;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.RadioButton rdkeinForm;
        private System.Windows.Forms.RadioButton rdForm4;
        private System.Windows.Forms.RadioButton rdForm3;
        private System.Windows.Forms.RadioButton rdForm2;
        private System.Windows.Forms.RadioButton rdForm1;
        private System.Windows.Forms.GroupBox groupBox1;
        private Klik.Windows.Forms.SizeLib.v3.SLResizer slResizer1;
        private System.Windows.Forms.Button btnChip;
    }
}
