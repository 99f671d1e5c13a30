namespace KAKASQL
{
    partial class formKAKASQL
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.karteDuplizierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.verknuepfungKarteUndBonsteuerungToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.farbenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.groupBoxKarte = new System.Windows.Forms.GroupBox();
            this.lblZeile2 = new System.Windows.Forms.Label();
            this.xtbZeile2 = new XTextBox.XTextBox();
            this.ucbLager = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbElektrKarte = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTischgruppe = new System.Windows.Forms.Label();
            this.uComboEditorTG = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.groupBoxElektrKarte = new System.Windows.Forms.GroupBox();
            this.lblBeginn = new System.Windows.Forms.Label();
            this.lblEnde = new System.Windows.Forms.Label();
            this.lblTag = new System.Windows.Forms.Label();
            this.lblVon = new System.Windows.Forms.Label();
            this.lblBis = new System.Windows.Forms.Label();
            this.lblPreis = new System.Windows.Forms.Label();
            this.lblKZ = new System.Windows.Forms.Label();
            this.uDateTimeBeginn1 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde1 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon1 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis1 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis1 = new XTextBox.XTextBox();
            this.tbKZ1 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn2 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde2 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_2 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon2 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis2 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis2 = new XTextBox.XTextBox();
            this.tbKZ2 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn3 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde3 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_3 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon3 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis3 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis3 = new XTextBox.XTextBox();
            this.tbKZ3 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn4 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde4 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_4 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon4 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis4 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis4 = new XTextBox.XTextBox();
            this.tbKZ4 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn5 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde5 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_5 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon5 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis5 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis5 = new XTextBox.XTextBox();
            this.tbKZ5 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn6 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde6 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_6 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon6 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis6 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis6 = new XTextBox.XTextBox();
            this.tbKZ6 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn7 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde7 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_7 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon7 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis7 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis7 = new XTextBox.XTextBox();
            this.tbKZ7 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn8 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde8 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_8 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon8 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis8 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis8 = new XTextBox.XTextBox();
            this.tbKZ8 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn9 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde9 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_9 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon9 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis9 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis9 = new XTextBox.XTextBox();
            this.tbKZ9 = new System.Windows.Forms.TextBox();
            this.uDateTimeBeginn10 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeEnde10 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uceTag_10 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDateTimeVon10 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.uDateTimeBis10 = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.xtbPreis10 = new XTextBox.XTextBox();
            this.tbKZ10 = new System.Windows.Forms.TextBox();
            this.ubtnKarteBearbeiten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnKarteSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.ubtnKarteLoeschen = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            formKAKASQL.pictureBoxSave = new System.Windows.Forms.PictureBox();
            this.menuStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            this.groupBoxKarte.SuspendLayout();
            this.groupBoxElektrKarte.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(formKAKASQL.pictureBoxSave)).BeginInit();
            this.SuspendLayout();
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.karteDuplizierenToolStripMenuItem,
            this.verknuepfungKarteUndBonsteuerungToolStripMenuItem,
            this.farbenToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(1000, 24);
            this.menuStrip1.TabIndex = 1;
            // 
            // karteDuplizierenToolStripMenuItem
            // 
            this.karteDuplizierenToolStripMenuItem.Name = "karteDuplizierenToolStripMenuItem";
            this.karteDuplizierenToolStripMenuItem.Text = "Karte duplizieren";
            this.karteDuplizierenToolStripMenuItem.Click += new System.EventHandler(this.karteDuplizierenToolStripMenuItem_Click);
            // 
            // verknuepfungKarteUndBonsteuerungToolStripMenuItem
            // 
            this.verknuepfungKarteUndBonsteuerungToolStripMenuItem.Name = "verknuepfungKarteUndBonsteuerungToolStripMenuItem";
            this.verknuepfungKarteUndBonsteuerungToolStripMenuItem.Text = "Verknüpfung Karte und Bonsteuerung";
            this.verknuepfungKarteUndBonsteuerungToolStripMenuItem.Click += new System.EventHandler(this.verknuepfungKarteUndBonsteuerungToolStripMenuItem_Click);
            // 
            // farbenToolStripMenuItem
            // 
            this.farbenToolStripMenuItem.Name = "farbenToolStripMenuItem";
            this.farbenToolStripMenuItem.Text = "Farben";
            this.farbenToolStripMenuItem.Click += new System.EventHandler(this.farbenToolStripMenuItem_Click);
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ultraGrid1.DisplayLayout.GroupByBox.Hidden = true;
            this.ultraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.ultraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.ultraGrid1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGrid1.Location = new System.Drawing.Point(12, 36);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(380, 540);
            this.ultraGrid1.TabIndex = 2;
            this.ultraGrid1.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ultraGrid1_InitializeLayout);
            this.ultraGrid1.AfterRowActivate += new System.EventHandler(this.ultraGrid1_AfterRowActivate);
            this.ultraGrid1.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.ultraGrid1_DoubleClickRow);
            this.ultraGrid1.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.ultraGrid1_BeforeColumnChooserDisplayed);
            this.ultraGrid1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ultraGrid1_KeyDown);
            // 
            // groupBoxKarte
            // 
            this.groupBoxKarte.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxKarte.Controls.Add(this.lblZeile2);
            this.groupBoxKarte.Controls.Add(this.xtbZeile2);
            this.groupBoxKarte.Controls.Add(this.ucbLager);
            this.groupBoxKarte.Controls.Add(this.ucbElektrKarte);
            this.groupBoxKarte.Controls.Add(this.lblTischgruppe);
            this.groupBoxKarte.Controls.Add(this.uComboEditorTG);
            this.groupBoxKarte.Controls.Add(this.groupBoxElektrKarte);
            this.groupBoxKarte.Location = new System.Drawing.Point(404, 30);
            this.groupBoxKarte.Name = "groupBoxKarte";
            this.groupBoxKarte.Size = new System.Drawing.Size(584, 546);
            this.groupBoxKarte.TabIndex = 3;
            this.groupBoxKarte.TabStop = false;
            this.groupBoxKarte.Text = "Karte";
            // 
            // lblZeile2
            // 
            this.lblZeile2.AutoSize = true;
            this.lblZeile2.Location = new System.Drawing.Point(10, 26);
            this.lblZeile2.Name = "lblZeile2";
            this.lblZeile2.Text = "Zeile 2";
            // 
            // xtbZeile2
            // 
            this.xtbZeile2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbZeile2.Location = new System.Drawing.Point(110, 23);
            this.xtbZeile2.MaxLength = 2;
            this.xtbZeile2.Name = "xtbZeile2";
            this.xtbZeile2.Size = new System.Drawing.Size(40, 20);
            this.xtbZeile2.TabIndex = 4;
            // 
            // ucbLager
            // 
            this.ucbLager.Location = new System.Drawing.Point(10, 52);
            this.ucbLager.Name = "ucbLager";
            this.ucbLager.Size = new System.Drawing.Size(200, 20);
            this.ucbLager.TabIndex = 5;
            this.ucbLager.Text = "Lagerkarte";
            // 
            // ucbElektrKarte
            // 
            this.ucbElektrKarte.Location = new System.Drawing.Point(10, 76);
            this.ucbElektrKarte.Name = "ucbElektrKarte";
            this.ucbElektrKarte.Size = new System.Drawing.Size(200, 20);
            this.ucbElektrKarte.TabIndex = 6;
            this.ucbElektrKarte.Text = "Elektronische Karte";
            // 
            // lblTischgruppe
            // 
            this.lblTischgruppe.AutoSize = true;
            this.lblTischgruppe.Location = new System.Drawing.Point(10, 106);
            this.lblTischgruppe.Name = "lblTischgruppe";
            this.lblTischgruppe.Text = "Tischgruppe";
            // 
            // uComboEditorTG
            // 
            this.uComboEditorTG.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorTG.Location = new System.Drawing.Point(110, 102);
            this.uComboEditorTG.Name = "uComboEditorTG";
            this.uComboEditorTG.Size = new System.Drawing.Size(200, 21);
            this.uComboEditorTG.TabIndex = 7;
            // 
            // groupBoxElektrKarte
            // 
            this.groupBoxElektrKarte.Controls.Add(this.lblBeginn);
            this.groupBoxElektrKarte.Controls.Add(this.lblEnde);
            this.groupBoxElektrKarte.Controls.Add(this.lblTag);
            this.groupBoxElektrKarte.Controls.Add(this.lblVon);
            this.groupBoxElektrKarte.Controls.Add(this.lblBis);
            this.groupBoxElektrKarte.Controls.Add(this.lblPreis);
            this.groupBoxElektrKarte.Controls.Add(this.lblKZ);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn1);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde1);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_1);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon1);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis1);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis1);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ1);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn2);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde2);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_2);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon2);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis2);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis2);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ2);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn3);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde3);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_3);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon3);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis3);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis3);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ3);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn4);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde4);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_4);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon4);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis4);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis4);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ4);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn5);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde5);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_5);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon5);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis5);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis5);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ5);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn6);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde6);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_6);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon6);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis6);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis6);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ6);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn7);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde7);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_7);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon7);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis7);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis7);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ7);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn8);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde8);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_8);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon8);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis8);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis8);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ8);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn9);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde9);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_9);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon9);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis9);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis9);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ9);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBeginn10);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeEnde10);
            this.groupBoxElektrKarte.Controls.Add(this.uceTag_10);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeVon10);
            this.groupBoxElektrKarte.Controls.Add(this.uDateTimeBis10);
            this.groupBoxElektrKarte.Controls.Add(this.xtbPreis10);
            this.groupBoxElektrKarte.Controls.Add(this.tbKZ10);
            this.groupBoxElektrKarte.Location = new System.Drawing.Point(6, 136);
            this.groupBoxElektrKarte.Name = "groupBoxElektrKarte";
            this.groupBoxElektrKarte.Size = new System.Drawing.Size(572, 404);
            this.groupBoxElektrKarte.TabIndex = 8;
            this.groupBoxElektrKarte.TabStop = false;
            this.groupBoxElektrKarte.Text = "Gültigkeit der elektronischen Karte";
            // 
            // lblBeginn
            // 
            this.lblBeginn.AutoSize = true;
            this.lblBeginn.Location = new System.Drawing.Point(10, 20);
            this.lblBeginn.Name = "lblBeginn";
            this.lblBeginn.Text = "Beginn";
            // 
            // lblEnde
            // 
            this.lblEnde.AutoSize = true;
            this.lblEnde.Location = new System.Drawing.Point(115, 20);
            this.lblEnde.Name = "lblEnde";
            this.lblEnde.Text = "Ende";
            // 
            // lblTag
            // 
            this.lblTag.AutoSize = true;
            this.lblTag.Location = new System.Drawing.Point(220, 20);
            this.lblTag.Name = "lblTag";
            this.lblTag.Text = "Tag";
            // 
            // lblVon
            // 
            this.lblVon.AutoSize = true;
            this.lblVon.Location = new System.Drawing.Point(325, 20);
            this.lblVon.Name = "lblVon";
            this.lblVon.Text = "Von";
            // 
            // lblBis
            // 
            this.lblBis.AutoSize = true;
            this.lblBis.Location = new System.Drawing.Point(395, 20);
            this.lblBis.Name = "lblBis";
            this.lblBis.Text = "Bis";
            // 
            // lblPreis
            // 
            this.lblPreis.AutoSize = true;
            this.lblPreis.Location = new System.Drawing.Point(465, 20);
            this.lblPreis.Name = "lblPreis";
            this.lblPreis.Text = "Preisebene";
            // 
            // lblKZ
            // 
            this.lblKZ.AutoSize = true;
            this.lblKZ.Location = new System.Drawing.Point(535, 20);
            this.lblKZ.Name = "lblKZ";
            this.lblKZ.Text = "KZ";
            // 
            // uDateTimeBeginn1
            // 
            this.uDateTimeBeginn1.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn1.Location = new System.Drawing.Point(10, 40);
            this.uDateTimeBeginn1.Name = "uDateTimeBeginn1";
            this.uDateTimeBeginn1.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn1.TabIndex = 9;
            // 
            // uDateTimeEnde1
            // 
            this.uDateTimeEnde1.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde1.Location = new System.Drawing.Point(115, 40);
            this.uDateTimeEnde1.Name = "uDateTimeEnde1";
            this.uDateTimeEnde1.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde1.TabIndex = 10;
            // 
            // uceTag_1
            // 
            this.uceTag_1.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_1.Location = new System.Drawing.Point(220, 40);
            this.uceTag_1.Name = "uceTag_1";
            this.uceTag_1.Size = new System.Drawing.Size(100, 20);
            this.uceTag_1.TabIndex = 11;
            // 
            // uDateTimeVon1
            // 
            this.uDateTimeVon1.CustomFormat = "HH:mm";
            this.uDateTimeVon1.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon1.ShowUpDown = true;
            this.uDateTimeVon1.Location = new System.Drawing.Point(325, 40);
            this.uDateTimeVon1.Name = "uDateTimeVon1";
            this.uDateTimeVon1.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon1.TabIndex = 12;
            // 
            // uDateTimeBis1
            // 
            this.uDateTimeBis1.CustomFormat = "HH:mm";
            this.uDateTimeBis1.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis1.ShowUpDown = true;
            this.uDateTimeBis1.Location = new System.Drawing.Point(395, 40);
            this.uDateTimeBis1.Name = "uDateTimeBis1";
            this.uDateTimeBis1.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis1.TabIndex = 13;
            // 
            // xtbPreis1
            // 
            this.xtbPreis1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis1.MaxLength = 1;
            this.xtbPreis1.Location = new System.Drawing.Point(465, 40);
            this.xtbPreis1.Name = "xtbPreis1";
            this.xtbPreis1.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis1.TabIndex = 14;
            // 
            // tbKZ1
            // 
            this.tbKZ1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ1.MaxLength = 1;
            this.tbKZ1.Location = new System.Drawing.Point(535, 40);
            this.tbKZ1.Name = "tbKZ1";
            this.tbKZ1.Size = new System.Drawing.Size(30, 20);
            this.tbKZ1.TabIndex = 15;
            // 
            // uDateTimeBeginn2
            // 
            this.uDateTimeBeginn2.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn2.Location = new System.Drawing.Point(10, 75);
            this.uDateTimeBeginn2.Name = "uDateTimeBeginn2";
            this.uDateTimeBeginn2.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn2.TabIndex = 16;
            // 
            // uDateTimeEnde2
            // 
            this.uDateTimeEnde2.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde2.Location = new System.Drawing.Point(115, 75);
            this.uDateTimeEnde2.Name = "uDateTimeEnde2";
            this.uDateTimeEnde2.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde2.TabIndex = 17;
            // 
            // uceTag_2
            // 
            this.uceTag_2.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_2.Location = new System.Drawing.Point(220, 75);
            this.uceTag_2.Name = "uceTag_2";
            this.uceTag_2.Size = new System.Drawing.Size(100, 20);
            this.uceTag_2.TabIndex = 18;
            // 
            // uDateTimeVon2
            // 
            this.uDateTimeVon2.CustomFormat = "HH:mm";
            this.uDateTimeVon2.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon2.ShowUpDown = true;
            this.uDateTimeVon2.Location = new System.Drawing.Point(325, 75);
            this.uDateTimeVon2.Name = "uDateTimeVon2";
            this.uDateTimeVon2.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon2.TabIndex = 19;
            // 
            // uDateTimeBis2
            // 
            this.uDateTimeBis2.CustomFormat = "HH:mm";
            this.uDateTimeBis2.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis2.ShowUpDown = true;
            this.uDateTimeBis2.Location = new System.Drawing.Point(395, 75);
            this.uDateTimeBis2.Name = "uDateTimeBis2";
            this.uDateTimeBis2.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis2.TabIndex = 20;
            // 
            // xtbPreis2
            // 
            this.xtbPreis2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis2.MaxLength = 1;
            this.xtbPreis2.Location = new System.Drawing.Point(465, 75);
            this.xtbPreis2.Name = "xtbPreis2";
            this.xtbPreis2.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis2.TabIndex = 21;
            // 
            // tbKZ2
            // 
            this.tbKZ2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ2.MaxLength = 1;
            this.tbKZ2.Location = new System.Drawing.Point(535, 75);
            this.tbKZ2.Name = "tbKZ2";
            this.tbKZ2.Size = new System.Drawing.Size(30, 20);
            this.tbKZ2.TabIndex = 22;
            // 
            // uDateTimeBeginn3
            // 
            this.uDateTimeBeginn3.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn3.Location = new System.Drawing.Point(10, 110);
            this.uDateTimeBeginn3.Name = "uDateTimeBeginn3";
            this.uDateTimeBeginn3.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn3.TabIndex = 23;
            // 
            // uDateTimeEnde3
            // 
            this.uDateTimeEnde3.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde3.Location = new System.Drawing.Point(115, 110);
            this.uDateTimeEnde3.Name = "uDateTimeEnde3";
            this.uDateTimeEnde3.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde3.TabIndex = 24;
            // 
            // uceTag_3
            // 
            this.uceTag_3.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_3.Location = new System.Drawing.Point(220, 110);
            this.uceTag_3.Name = "uceTag_3";
            this.uceTag_3.Size = new System.Drawing.Size(100, 20);
            this.uceTag_3.TabIndex = 25;
            // 
            // uDateTimeVon3
            // 
            this.uDateTimeVon3.CustomFormat = "HH:mm";
            this.uDateTimeVon3.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon3.ShowUpDown = true;
            this.uDateTimeVon3.Location = new System.Drawing.Point(325, 110);
            this.uDateTimeVon3.Name = "uDateTimeVon3";
            this.uDateTimeVon3.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon3.TabIndex = 26;
            // 
            // uDateTimeBis3
            // 
            this.uDateTimeBis3.CustomFormat = "HH:mm";
            this.uDateTimeBis3.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis3.ShowUpDown = true;
            this.uDateTimeBis3.Location = new System.Drawing.Point(395, 110);
            this.uDateTimeBis3.Name = "uDateTimeBis3";
            this.uDateTimeBis3.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis3.TabIndex = 27;
            // 
            // xtbPreis3
            // 
            this.xtbPreis3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis3.MaxLength = 1;
            this.xtbPreis3.Location = new System.Drawing.Point(465, 110);
            this.xtbPreis3.Name = "xtbPreis3";
            this.xtbPreis3.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis3.TabIndex = 28;
            // 
            // tbKZ3
            // 
            this.tbKZ3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ3.MaxLength = 1;
            this.tbKZ3.Location = new System.Drawing.Point(535, 110);
            this.tbKZ3.Name = "tbKZ3";
            this.tbKZ3.Size = new System.Drawing.Size(30, 20);
            this.tbKZ3.TabIndex = 29;
            // 
            // uDateTimeBeginn4
            // 
            this.uDateTimeBeginn4.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn4.Location = new System.Drawing.Point(10, 145);
            this.uDateTimeBeginn4.Name = "uDateTimeBeginn4";
            this.uDateTimeBeginn4.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn4.TabIndex = 30;
            // 
            // uDateTimeEnde4
            // 
            this.uDateTimeEnde4.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde4.Location = new System.Drawing.Point(115, 145);
            this.uDateTimeEnde4.Name = "uDateTimeEnde4";
            this.uDateTimeEnde4.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde4.TabIndex = 31;
            // 
            // uceTag_4
            // 
            this.uceTag_4.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_4.Location = new System.Drawing.Point(220, 145);
            this.uceTag_4.Name = "uceTag_4";
            this.uceTag_4.Size = new System.Drawing.Size(100, 20);
            this.uceTag_4.TabIndex = 32;
            // 
            // uDateTimeVon4
            // 
            this.uDateTimeVon4.CustomFormat = "HH:mm";
            this.uDateTimeVon4.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon4.ShowUpDown = true;
            this.uDateTimeVon4.Location = new System.Drawing.Point(325, 145);
            this.uDateTimeVon4.Name = "uDateTimeVon4";
            this.uDateTimeVon4.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon4.TabIndex = 33;
            // 
            // uDateTimeBis4
            // 
            this.uDateTimeBis4.CustomFormat = "HH:mm";
            this.uDateTimeBis4.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis4.ShowUpDown = true;
            this.uDateTimeBis4.Location = new System.Drawing.Point(395, 145);
            this.uDateTimeBis4.Name = "uDateTimeBis4";
            this.uDateTimeBis4.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis4.TabIndex = 34;
            // 
            // xtbPreis4
            // 
            this.xtbPreis4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis4.MaxLength = 1;
            this.xtbPreis4.Location = new System.Drawing.Point(465, 145);
            this.xtbPreis4.Name = "xtbPreis4";
            this.xtbPreis4.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis4.TabIndex = 35;
            // 
            // tbKZ4
            // 
            this.tbKZ4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ4.MaxLength = 1;
            this.tbKZ4.Location = new System.Drawing.Point(535, 145);
            this.tbKZ4.Name = "tbKZ4";
            this.tbKZ4.Size = new System.Drawing.Size(30, 20);
            this.tbKZ4.TabIndex = 36;
            // 
            // uDateTimeBeginn5
            // 
            this.uDateTimeBeginn5.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn5.Location = new System.Drawing.Point(10, 180);
            this.uDateTimeBeginn5.Name = "uDateTimeBeginn5";
            this.uDateTimeBeginn5.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn5.TabIndex = 37;
            // 
            // uDateTimeEnde5
            // 
            this.uDateTimeEnde5.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde5.Location = new System.Drawing.Point(115, 180);
            this.uDateTimeEnde5.Name = "uDateTimeEnde5";
            this.uDateTimeEnde5.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde5.TabIndex = 38;
            // 
            // uceTag_5
            // 
            this.uceTag_5.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_5.Location = new System.Drawing.Point(220, 180);
            this.uceTag_5.Name = "uceTag_5";
            this.uceTag_5.Size = new System.Drawing.Size(100, 20);
            this.uceTag_5.TabIndex = 39;
            // 
            // uDateTimeVon5
            // 
            this.uDateTimeVon5.CustomFormat = "HH:mm";
            this.uDateTimeVon5.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon5.ShowUpDown = true;
            this.uDateTimeVon5.Location = new System.Drawing.Point(325, 180);
            this.uDateTimeVon5.Name = "uDateTimeVon5";
            this.uDateTimeVon5.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon5.TabIndex = 40;
            // 
            // uDateTimeBis5
            // 
            this.uDateTimeBis5.CustomFormat = "HH:mm";
            this.uDateTimeBis5.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis5.ShowUpDown = true;
            this.uDateTimeBis5.Location = new System.Drawing.Point(395, 180);
            this.uDateTimeBis5.Name = "uDateTimeBis5";
            this.uDateTimeBis5.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis5.TabIndex = 41;
            // 
            // xtbPreis5
            // 
            this.xtbPreis5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis5.MaxLength = 1;
            this.xtbPreis5.Location = new System.Drawing.Point(465, 180);
            this.xtbPreis5.Name = "xtbPreis5";
            this.xtbPreis5.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis5.TabIndex = 42;
            // 
            // tbKZ5
            // 
            this.tbKZ5.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ5.MaxLength = 1;
            this.tbKZ5.Location = new System.Drawing.Point(535, 180);
            this.tbKZ5.Name = "tbKZ5";
            this.tbKZ5.Size = new System.Drawing.Size(30, 20);
            this.tbKZ5.TabIndex = 43;
            // 
            // uDateTimeBeginn6
            // 
            this.uDateTimeBeginn6.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn6.Location = new System.Drawing.Point(10, 215);
            this.uDateTimeBeginn6.Name = "uDateTimeBeginn6";
            this.uDateTimeBeginn6.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn6.TabIndex = 44;
            // 
            // uDateTimeEnde6
            // 
            this.uDateTimeEnde6.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde6.Location = new System.Drawing.Point(115, 215);
            this.uDateTimeEnde6.Name = "uDateTimeEnde6";
            this.uDateTimeEnde6.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde6.TabIndex = 45;
            // 
            // uceTag_6
            // 
            this.uceTag_6.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_6.Location = new System.Drawing.Point(220, 215);
            this.uceTag_6.Name = "uceTag_6";
            this.uceTag_6.Size = new System.Drawing.Size(100, 20);
            this.uceTag_6.TabIndex = 46;
            // 
            // uDateTimeVon6
            // 
            this.uDateTimeVon6.CustomFormat = "HH:mm";
            this.uDateTimeVon6.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon6.ShowUpDown = true;
            this.uDateTimeVon6.Location = new System.Drawing.Point(325, 215);
            this.uDateTimeVon6.Name = "uDateTimeVon6";
            this.uDateTimeVon6.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon6.TabIndex = 47;
            // 
            // uDateTimeBis6
            // 
            this.uDateTimeBis6.CustomFormat = "HH:mm";
            this.uDateTimeBis6.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis6.ShowUpDown = true;
            this.uDateTimeBis6.Location = new System.Drawing.Point(395, 215);
            this.uDateTimeBis6.Name = "uDateTimeBis6";
            this.uDateTimeBis6.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis6.TabIndex = 48;
            // 
            // xtbPreis6
            // 
            this.xtbPreis6.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis6.MaxLength = 1;
            this.xtbPreis6.Location = new System.Drawing.Point(465, 215);
            this.xtbPreis6.Name = "xtbPreis6";
            this.xtbPreis6.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis6.TabIndex = 49;
            // 
            // tbKZ6
            // 
            this.tbKZ6.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ6.MaxLength = 1;
            this.tbKZ6.Location = new System.Drawing.Point(535, 215);
            this.tbKZ6.Name = "tbKZ6";
            this.tbKZ6.Size = new System.Drawing.Size(30, 20);
            this.tbKZ6.TabIndex = 50;
            // 
            // uDateTimeBeginn7
            // 
            this.uDateTimeBeginn7.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn7.Location = new System.Drawing.Point(10, 250);
            this.uDateTimeBeginn7.Name = "uDateTimeBeginn7";
            this.uDateTimeBeginn7.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn7.TabIndex = 51;
            // 
            // uDateTimeEnde7
            // 
            this.uDateTimeEnde7.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde7.Location = new System.Drawing.Point(115, 250);
            this.uDateTimeEnde7.Name = "uDateTimeEnde7";
            this.uDateTimeEnde7.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde7.TabIndex = 52;
            // 
            // uceTag_7
            // 
            this.uceTag_7.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_7.Location = new System.Drawing.Point(220, 250);
            this.uceTag_7.Name = "uceTag_7";
            this.uceTag_7.Size = new System.Drawing.Size(100, 20);
            this.uceTag_7.TabIndex = 53;
            // 
            // uDateTimeVon7
            // 
            this.uDateTimeVon7.CustomFormat = "HH:mm";
            this.uDateTimeVon7.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon7.ShowUpDown = true;
            this.uDateTimeVon7.Location = new System.Drawing.Point(325, 250);
            this.uDateTimeVon7.Name = "uDateTimeVon7";
            this.uDateTimeVon7.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon7.TabIndex = 54;
            // 
            // uDateTimeBis7
            // 
            this.uDateTimeBis7.CustomFormat = "HH:mm";
            this.uDateTimeBis7.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis7.ShowUpDown = true;
            this.uDateTimeBis7.Location = new System.Drawing.Point(395, 250);
            this.uDateTimeBis7.Name = "uDateTimeBis7";
            this.uDateTimeBis7.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis7.TabIndex = 55;
            // 
            // xtbPreis7
            // 
            this.xtbPreis7.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis7.MaxLength = 1;
            this.xtbPreis7.Location = new System.Drawing.Point(465, 250);
            this.xtbPreis7.Name = "xtbPreis7";
            this.xtbPreis7.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis7.TabIndex = 56;
            // 
            // tbKZ7
            // 
            this.tbKZ7.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ7.MaxLength = 1;
            this.tbKZ7.Location = new System.Drawing.Point(535, 250);
            this.tbKZ7.Name = "tbKZ7";
            this.tbKZ7.Size = new System.Drawing.Size(30, 20);
            this.tbKZ7.TabIndex = 57;
            // 
            // uDateTimeBeginn8
            // 
            this.uDateTimeBeginn8.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn8.Location = new System.Drawing.Point(10, 285);
            this.uDateTimeBeginn8.Name = "uDateTimeBeginn8";
            this.uDateTimeBeginn8.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn8.TabIndex = 58;
            // 
            // uDateTimeEnde8
            // 
            this.uDateTimeEnde8.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde8.Location = new System.Drawing.Point(115, 285);
            this.uDateTimeEnde8.Name = "uDateTimeEnde8";
            this.uDateTimeEnde8.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde8.TabIndex = 59;
            // 
            // uceTag_8
            // 
            this.uceTag_8.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_8.Location = new System.Drawing.Point(220, 285);
            this.uceTag_8.Name = "uceTag_8";
            this.uceTag_8.Size = new System.Drawing.Size(100, 20);
            this.uceTag_8.TabIndex = 60;
            // 
            // uDateTimeVon8
            // 
            this.uDateTimeVon8.CustomFormat = "HH:mm";
            this.uDateTimeVon8.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon8.ShowUpDown = true;
            this.uDateTimeVon8.Location = new System.Drawing.Point(325, 285);
            this.uDateTimeVon8.Name = "uDateTimeVon8";
            this.uDateTimeVon8.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon8.TabIndex = 61;
            // 
            // uDateTimeBis8
            // 
            this.uDateTimeBis8.CustomFormat = "HH:mm";
            this.uDateTimeBis8.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis8.ShowUpDown = true;
            this.uDateTimeBis8.Location = new System.Drawing.Point(395, 285);
            this.uDateTimeBis8.Name = "uDateTimeBis8";
            this.uDateTimeBis8.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis8.TabIndex = 62;
            // 
            // xtbPreis8
            // 
            this.xtbPreis8.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis8.MaxLength = 1;
            this.xtbPreis8.Location = new System.Drawing.Point(465, 285);
            this.xtbPreis8.Name = "xtbPreis8";
            this.xtbPreis8.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis8.TabIndex = 63;
            // 
            // tbKZ8
            // 
            this.tbKZ8.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ8.MaxLength = 1;
            this.tbKZ8.Location = new System.Drawing.Point(535, 285);
            this.tbKZ8.Name = "tbKZ8";
            this.tbKZ8.Size = new System.Drawing.Size(30, 20);
            this.tbKZ8.TabIndex = 64;
            // 
            // uDateTimeBeginn9
            // 
            this.uDateTimeBeginn9.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn9.Location = new System.Drawing.Point(10, 320);
            this.uDateTimeBeginn9.Name = "uDateTimeBeginn9";
            this.uDateTimeBeginn9.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn9.TabIndex = 65;
            // 
            // uDateTimeEnde9
            // 
            this.uDateTimeEnde9.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde9.Location = new System.Drawing.Point(115, 320);
            this.uDateTimeEnde9.Name = "uDateTimeEnde9";
            this.uDateTimeEnde9.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde9.TabIndex = 66;
            // 
            // uceTag_9
            // 
            this.uceTag_9.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_9.Location = new System.Drawing.Point(220, 320);
            this.uceTag_9.Name = "uceTag_9";
            this.uceTag_9.Size = new System.Drawing.Size(100, 20);
            this.uceTag_9.TabIndex = 67;
            // 
            // uDateTimeVon9
            // 
            this.uDateTimeVon9.CustomFormat = "HH:mm";
            this.uDateTimeVon9.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon9.ShowUpDown = true;
            this.uDateTimeVon9.Location = new System.Drawing.Point(325, 320);
            this.uDateTimeVon9.Name = "uDateTimeVon9";
            this.uDateTimeVon9.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon9.TabIndex = 68;
            // 
            // uDateTimeBis9
            // 
            this.uDateTimeBis9.CustomFormat = "HH:mm";
            this.uDateTimeBis9.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis9.ShowUpDown = true;
            this.uDateTimeBis9.Location = new System.Drawing.Point(395, 320);
            this.uDateTimeBis9.Name = "uDateTimeBis9";
            this.uDateTimeBis9.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis9.TabIndex = 69;
            // 
            // xtbPreis9
            // 
            this.xtbPreis9.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis9.MaxLength = 1;
            this.xtbPreis9.Location = new System.Drawing.Point(465, 320);
            this.xtbPreis9.Name = "xtbPreis9";
            this.xtbPreis9.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis9.TabIndex = 70;
            // 
            // tbKZ9
            // 
            this.tbKZ9.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ9.MaxLength = 1;
            this.tbKZ9.Location = new System.Drawing.Point(535, 320);
            this.tbKZ9.Name = "tbKZ9";
            this.tbKZ9.Size = new System.Drawing.Size(30, 20);
            this.tbKZ9.TabIndex = 71;
            // 
            // uDateTimeBeginn10
            // 
            this.uDateTimeBeginn10.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeBeginn10.Location = new System.Drawing.Point(10, 355);
            this.uDateTimeBeginn10.Name = "uDateTimeBeginn10";
            this.uDateTimeBeginn10.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeBeginn10.TabIndex = 72;
            // 
            // uDateTimeEnde10
            // 
            this.uDateTimeEnde10.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.uDateTimeEnde10.Location = new System.Drawing.Point(115, 355);
            this.uDateTimeEnde10.Name = "uDateTimeEnde10";
            this.uDateTimeEnde10.Size = new System.Drawing.Size(100, 20);
            this.uDateTimeEnde10.TabIndex = 73;
            // 
            // uceTag_10
            // 
            this.uceTag_10.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTag_10.Location = new System.Drawing.Point(220, 355);
            this.uceTag_10.Name = "uceTag_10";
            this.uceTag_10.Size = new System.Drawing.Size(100, 20);
            this.uceTag_10.TabIndex = 74;
            // 
            // uDateTimeVon10
            // 
            this.uDateTimeVon10.CustomFormat = "HH:mm";
            this.uDateTimeVon10.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeVon10.ShowUpDown = true;
            this.uDateTimeVon10.Location = new System.Drawing.Point(325, 355);
            this.uDateTimeVon10.Name = "uDateTimeVon10";
            this.uDateTimeVon10.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeVon10.TabIndex = 75;
            // 
            // uDateTimeBis10
            // 
            this.uDateTimeBis10.CustomFormat = "HH:mm";
            this.uDateTimeBis10.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.uDateTimeBis10.ShowUpDown = true;
            this.uDateTimeBis10.Location = new System.Drawing.Point(395, 355);
            this.uDateTimeBis10.Name = "uDateTimeBis10";
            this.uDateTimeBis10.Size = new System.Drawing.Size(65, 20);
            this.uDateTimeBis10.TabIndex = 76;
            // 
            // xtbPreis10
            // 
            this.xtbPreis10.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPreis10.MaxLength = 1;
            this.xtbPreis10.Location = new System.Drawing.Point(465, 355);
            this.xtbPreis10.Name = "xtbPreis10";
            this.xtbPreis10.Size = new System.Drawing.Size(40, 20);
            this.xtbPreis10.TabIndex = 77;
            // 
            // tbKZ10
            // 
            this.tbKZ10.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbKZ10.MaxLength = 1;
            this.tbKZ10.Location = new System.Drawing.Point(535, 355);
            this.tbKZ10.Name = "tbKZ10";
            this.tbKZ10.Size = new System.Drawing.Size(30, 20);
            this.tbKZ10.TabIndex = 78;
            // 
            // ubtnKarteBearbeiten
            // 
            this.ubtnKarteBearbeiten.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnKarteBearbeiten.Appearance = appearance1;
            this.ubtnKarteBearbeiten.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnKarteBearbeiten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnKarteBearbeiten.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnKarteBearbeiten.Location = new System.Drawing.Point(12, 590);
            this.ubtnKarteBearbeiten.Name = "ubtnKarteBearbeiten";
            this.ubtnKarteBearbeiten.Size = new System.Drawing.Size(120, 40);
            this.ubtnKarteBearbeiten.TabIndex = 79;
            this.ubtnKarteBearbeiten.Text = "Bearbeiten";
            this.ubtnKarteBearbeiten.Click += new System.EventHandler(this.ubtnKarteBearbeiten_Click);
            // 
            // ubtnKarteSpeichern
            // 
            this.ubtnKarteSpeichern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnKarteSpeichern.Appearance = appearance1;
            this.ubtnKarteSpeichern.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnKarteSpeichern.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnKarteSpeichern.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnKarteSpeichern.Location = new System.Drawing.Point(138, 590);
            this.ubtnKarteSpeichern.Name = "ubtnKarteSpeichern";
            this.ubtnKarteSpeichern.Size = new System.Drawing.Size(120, 40);
            this.ubtnKarteSpeichern.TabIndex = 80;
            this.ubtnKarteSpeichern.Text = "Speichern";
            this.ubtnKarteSpeichern.Click += new System.EventHandler(this.ubtnKarteSpeichern_Click);
            // 
            // ubtnKarteLoeschen
            // 
            this.ubtnKarteLoeschen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnKarteLoeschen.Appearance = appearance1;
            this.ubtnKarteLoeschen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.ubtnKarteLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnKarteLoeschen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ubtnKarteLoeschen.Location = new System.Drawing.Point(264, 590);
            this.ubtnKarteLoeschen.Name = "ubtnKarteLoeschen";
            this.ubtnKarteLoeschen.Size = new System.Drawing.Size(120, 40);
            this.ubtnKarteLoeschen.TabIndex = 81;
            this.ubtnKarteLoeschen.Text = "Löschen";
            this.ubtnKarteLoeschen.Click += new System.EventHandler(this.ubtnKarteLoeschen_Click);
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.uBtnSchliessen.Appearance = appearance1;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Location = new System.Drawing.Point(842, 584);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(146, 53);
            this.uBtnSchliessen.TabIndex = 82;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // pictureBoxSave
            // 
            formKAKASQL.pictureBoxSave.BackColor = System.Drawing.Color.White;
            formKAKASQL.pictureBoxSave.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            formKAKASQL.pictureBoxSave.Location = new System.Drawing.Point(400, 300);
            formKAKASQL.pictureBoxSave.Name = "pictureBoxSave";
            formKAKASQL.pictureBoxSave.Size = new System.Drawing.Size(200, 80);
            formKAKASQL.pictureBoxSave.TabStop = false;
            formKAKASQL.pictureBoxSave.Visible = false;
            // 
            // formKAKASQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1000, 649);
            this.Controls.Add(formKAKASQL.pictureBoxSave);
            this.Controls.Add(this.ultraGrid1);
            this.Controls.Add(this.groupBoxKarte);
            this.Controls.Add(this.ubtnKarteBearbeiten);
            this.Controls.Add(this.ubtnKarteSpeichern);
            this.Controls.Add(this.ubtnKarteLoeschen);
            this.Controls.Add(this.uBtnSchliessen);
            this.Controls.Add(this.menuStrip1);
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "formKAKASQL";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Karten";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formKAKASQL_FormClosing);
            this.Load += new System.EventHandler(this.formKAKASQL_Load);
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.groupBoxElektrKarte.ResumeLayout(false);
            this.groupBoxElektrKarte.PerformLayout();
            this.groupBoxKarte.ResumeLayout(false);
            this.groupBoxKarte.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(formKAKASQL.pictureBoxSave)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem karteDuplizierenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem verknuepfungKarteUndBonsteuerungToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem farbenToolStripMenuItem;
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid1;
        private System.Windows.Forms.GroupBox groupBoxKarte;
        private System.Windows.Forms.Label lblZeile2;
        private XTextBox.XTextBox xtbZeile2;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbLager;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbElektrKarte;
        private System.Windows.Forms.Label lblTischgruppe;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorTG;
        private System.Windows.Forms.GroupBox groupBoxElektrKarte;
        private System.Windows.Forms.Label lblBeginn;
        private System.Windows.Forms.Label lblEnde;
        private System.Windows.Forms.Label lblTag;
        private System.Windows.Forms.Label lblVon;
        private System.Windows.Forms.Label lblBis;
        private System.Windows.Forms.Label lblPreis;
        private System.Windows.Forms.Label lblKZ;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn1;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_1;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon1;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis1;
        private XTextBox.XTextBox xtbPreis1;
        private System.Windows.Forms.TextBox tbKZ1;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn2;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde2;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_2;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon2;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis2;
        private XTextBox.XTextBox xtbPreis2;
        private System.Windows.Forms.TextBox tbKZ2;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn3;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde3;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_3;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon3;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis3;
        private XTextBox.XTextBox xtbPreis3;
        private System.Windows.Forms.TextBox tbKZ3;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn4;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde4;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_4;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon4;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis4;
        private XTextBox.XTextBox xtbPreis4;
        private System.Windows.Forms.TextBox tbKZ4;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn5;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde5;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_5;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon5;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis5;
        private XTextBox.XTextBox xtbPreis5;
        private System.Windows.Forms.TextBox tbKZ5;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn6;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde6;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_6;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon6;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis6;
        private XTextBox.XTextBox xtbPreis6;
        private System.Windows.Forms.TextBox tbKZ6;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn7;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde7;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_7;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon7;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis7;
        private XTextBox.XTextBox xtbPreis7;
        private System.Windows.Forms.TextBox tbKZ7;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn8;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde8;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_8;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon8;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis8;
        private XTextBox.XTextBox xtbPreis8;
        private System.Windows.Forms.TextBox tbKZ8;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn9;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde9;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_9;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon9;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis9;
        private XTextBox.XTextBox xtbPreis9;
        private System.Windows.Forms.TextBox tbKZ9;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBeginn10;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeEnde10;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTag_10;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeVon10;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor uDateTimeBis10;
        private XTextBox.XTextBox xtbPreis10;
        private System.Windows.Forms.TextBox tbKZ10;
        private Infragistics.Win.Misc.UltraButton ubtnKarteBearbeiten;
        private Infragistics.Win.Misc.UltraButton ubtnKarteSpeichern;
        private Infragistics.Win.Misc.UltraButton ubtnKarteLoeschen;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
        internal static System.Windows.Forms.PictureBox pictureBoxSave;
    }
}
