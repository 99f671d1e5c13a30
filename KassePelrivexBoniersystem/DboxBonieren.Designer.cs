#region

using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using ExtendedTextBox;
using ICSharpCode.SharpZipLib.Zip;
using KassePelrivexBoniersystem.Properties;
using Klik.Windows.Forms.SizeLib.v3;
using MaskePelrivexGatWriter.GatHandling.Sites.GatSite;
using Ordercard;
using GALVONIA.WaiterKey;
using Pervasive.Data.SqlClient;
using Sysbytes.ControlLibrary;
using Tischplan;

#endregion

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            SLControl sLControl1 = new SLControl();
            SLControl sLControl2 = new SLControl();
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            label1 = new Label();
            pnAnzeige = new Panel();
            lblTagesdatum = new Label();
            lblRetr = new Label();
            lblTischnummer = new Label();
            btnRetr = new Button();
            btnTi = new Button();
            btnAbmelden = new Button();
            pnView = new Panel();
            btnDelArtikel = new Button();
            btnAddArtikel = new Button();
            btnArtikelstamm = new Button();
            btnPGMBack = new Button();
            lstPositionen = new ListView();
            columnHeader1 = new ColumnHeader();
            columnHeader2 = new ColumnHeader();
            columnHeader3 = new ColumnHeader();
            columnHeader4 = new ColumnHeader();
            columnHeader5 = new ColumnHeader();
            columnHeader6 = new ColumnHeader();
            columnHeader7 = new ColumnHeader();
            columnHeader8 = new ColumnHeader();
            columnHeader9 = new ColumnHeader();
            columnHeader10 = new ColumnHeader();
            pnEdit = new Panel();
            label3 = new Label();
            cboEditBonsort = new ComboBox();
            btnSchließen = new Button();
            lblEditRest = new Label();
            lblRest = new Label();
            button19 = new Button();
            button18 = new Button();
            btnEditKomma = new Button();
            button16 = new Button();
            label5 = new Label();
            cboEditPreis = new ComboBox();
            btnEditClear = new Button();
            btnEditOK = new Button();
            btnEditAbbrechen = new Button();
            btnEditRetrLoeschen = new Button();
            btnEditSplitten = new Button();
            btnEditZimmer = new Button();
            txtEditBez = new ExtTextBox();
            label4 = new Label();
            txtEditPreis = new ExtTextBox();
            lblEditPreis = new Label();
            txtEditMenge = new ExtTextBox();
            label2 = new Label();
            txtEditRetr = new ExtTextBox();
            btnEditPlusMinus = new Button();
            button5 = new Button();
            button6 = new Button();
            button7 = new Button();
            button8 = new Button();
            button9 = new Button();
            button10 = new Button();
            button11 = new Button();
            button12 = new Button();
            button13 = new Button();
            button14 = new Button();
            button4 = new Button();
            button3 = new Button();
            button2 = new Button();
            btnBackSpace = new Button();
            btnSpace = new Button();
            btnUmschalt = new Button();
            btnM = new Button();
            btnN = new Button();
            btnB = new Button();
            btnV = new Button();
            btnC = new Button();
            btnX = new Button();
            btnY = new Button();
            btnP = new Button();
            btnO = new Button();
            btnI = new Button();
            btnU = new Button();
            btnZ = new Button();
            btnT = new Button();
            btnR = new Button();
            btnE = new Button();
            btnW = new Button();
            btnQ = new Button();
            btnL = new Button();
            btnK = new Button();
            btnJ = new Button();
            btnH = new Button();
            btnG = new Button();
            btnF = new Button();
            btnD = new Button();
            btnS = new Button();
            btnA = new Button();
            pnSparten = new Panel();
            pnBeilKarte = new Panel();
            btnKarte = new Button();
            btnBeilagen = new Button();
            pnArtikel = new Panel();
            btnEdit = new Button();
            lblSuTisch = new Label();
            lblEingabeOK = new Label();
            tmTg = new System.Windows.Forms.Timer(components);
            pnInfo = new Panel();
            lblSuTisch2 = new Label();
            btnZoom = new Button();
            btnUp = new Button();
            txtEingabe = new ExtTextBox();
            btnDown = new Button();
            tgChipleser = new System.Windows.Forms.Timer(components);
            tmClickBuffer = new System.Windows.Forms.Timer(components);
            lstMBDisp = new ListView();
            Menge = new ColumnHeader();
            Bez = new ColumnHeader();
            pnMBDisp = new Panel();
            btnMBOk = new SBButton();
            btnMBCancel = new SBButton();
            slResizer1 = new SLResizer(components);
            pnAddArtikel = new Panel();
            pnArSelect2 = new Panel();
            panel1 = new Panel();
            button1 = new Button();
            btnArsemi = new Button();
            btnArue = new Button();
            btnArae = new Button();
            btnArkom = new Button();
            btnArm = new Button();
            btnArn = new Button();
            btnArb = new Button();
            btnArv = new Button();
            btnArc = new Button();
            btnArx = new Button();
            btnAry = new Button();
            btnAroe = new Button();
            btnArl = new Button();
            btnArk = new Button();
            btnArj = new Button();
            btnArh = new Button();
            btnArg = new Button();
            btnArf = new Button();
            btnArd = new Button();
            btnArs = new Button();
            btnAra = new Button();
            btnArp = new Button();
            btnAro = new Button();
            btnAri = new Button();
            btnAru = new Button();
            btnArz = new Button();
            btnArt = new Button();
            btnArr = new Button();
            btnAre = new Button();
            btnArw = new Button();
            btnArq = new Button();
            btnArClear = new Button();
            txtSelectArbez = new TextBox();
            label6 = new Label();
            txtSelectKarte = new TextBox();
            label7 = new Label();
            dvArtikel = new DataGridView();
            btnClose = new Button();
            picPos2 = new PictureBox();
            picPos = new PictureBox();
            btnRE = new Button();
            btnSplt = new Button();
            btnWB = new Button();
            btnZwBon = new Button();
            btnSammeln = new Button();
            btn3 = new Button();
            btn4 = new Button();
            btn2 = new Button();
            btn7 = new Button();
            btn1 = new Button();
            btn9 = new Button();
            btn5 = new Button();
            btn6 = new Button();
            btn8 = new Button();
            btn0 = new Button();
            btnAnzg = new Button();
            btnCancel = new Button();
            btnProduktInfo = new Button();
            btnSto = new Button();
            btnCC = new Button();
            btnBK = new Button();
            btnZwBonSB = new Button();
            btnPGM = new Button();
            btnManChip = new Button();
            btnBestellvorschlag = new Button();
            btnRabatt = new Button();
            btnAr = new Button();
            btnMwst = new Button();
            btnKomma = new Button();
            lblGastKurz = new Label();
            lblGastname = new Label();
            lblBediener = new Label();
            btnPlusMinus = new Button();
            btnZwReSB = new Button();
            lblChip = new Label();
            btnMBDisp = new Button();
            btnAltTab = new Button();
            lblGastKurz2 = new Label();
            lblGastname2 = new Label();
            btnTi2 = new Button();
            lblPreisEbene = new Label();
            btnGang = new Button();
            pnFunktionen = new Panel();
            picWB = new PictureBox();
            btnBarNormal = new Button();
            btnMalX = new Button();
            pnAnzeige.SuspendLayout();
            pnView.SuspendLayout();
            pnEdit.SuspendLayout();
            pnSparten.SuspendLayout();
            pnBeilKarte.SuspendLayout();
            pnInfo.SuspendLayout();
            pnMBDisp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)slResizer1).BeginInit();
            pnAddArtikel.SuspendLayout();
            pnArSelect2.SuspendLayout();
            panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dvArtikel).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picPos2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)picPos).BeginInit();
            pnFunktionen.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)picWB).BeginInit();
            SuspendLayout();
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            label1.Location = new Point(16, 5);
            label1.Name = "label1";
            label1.Size = new Size(80, 20);
            label1.TabIndex = 101;
            label1.Text = "R.träger:";
            // 
            // pnAnzeige
            // 
            pnAnzeige.BackColor = Color.FromArgb( 231,  235,  239);
            pnAnzeige.Controls.Add(lblTagesdatum);
            pnAnzeige.Controls.Add(lblRetr);
            pnAnzeige.Controls.Add(lblTischnummer);
            pnAnzeige.Controls.Add(btnRetr);
            pnAnzeige.Controls.Add(btnTi);
            pnAnzeige.Controls.Add(btnAbmelden);
            pnAnzeige.Location = new Point(3,  0);
            pnAnzeige.Name = "pnAnzeige";
            pnAnzeige.Size = new Size(484,  38);
            pnAnzeige.TabIndex = 4;
            // 
            // lblTagesdatum
            // 
            lblTagesdatum.AutoSize = true;
            lblTagesdatum.Location = new Point(418,  16);
            lblTagesdatum.Name = "lblTagesdatum";
            lblTagesdatum.Size = new Size(62,  13);
            lblTagesdatum.TabIndex = 5;
            lblTagesdatum.Text = "tagesdatum";
            // 
            // lblRetr
            // 
            lblRetr.AutoSize = true;
            lblRetr.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblRetr.Location = new Point(355,  13);
            lblRetr.Name = "lblRetr";
            lblRetr.Size = new Size(46,  20);
            lblRetr.TabIndex = 4;
            lblRetr.Text = "REtr";
            // 
            // lblTischnummer
            // 
            lblTischnummer.AutoSize = true;
            lblTischnummer.BackColor = SystemColors.HighlightText;
            lblTischnummer.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblTischnummer.ForeColor = Color.Red;
            lblTischnummer.Location = new Point(KeyValueAlt,  12);
            lblTischnummer.Name = "lblTischnummer";
            lblTischnummer.Size = new Size(115,  20);
            lblTischnummer.TabIndex = 3;
            lblTischnummer.Text = "Tischnummer";
            lblTischnummer.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // btnRetr
            // 
            btnRetr.BackColor = Color.LightSteelBlue;
            btnRetr.ForeColor = SystemColors.ControlText;
            btnRetr.Location = new Point(296,  2);
            btnRetr.Name = "btnRetr";
            btnRetr.Size = new Size(52,  34);
            btnRetr.TabIndex = 2;
            btnRetr.Text = "Retr:";
            btnRetr.UseVisualStyleBackColor = false;
            btnRetr.Click += btnPushButton_Click;
            // 
            // btnTi
            // 
            btnTi.BackColor = Color.LightSteelBlue;
            btnTi.ForeColor = SystemColors.ControlText;
            btnTi.Location = new Point(86,  2);
            btnTi.Name = "btnTi";
            btnTi.Size = new Size(76,  34);
            btnTi.TabIndex = 1;
            btnTi.Text = "Tisch";
            btnTi.UseVisualStyleBackColor = false;
            btnTi.Click += btnTi_Click;
            // 
            // btnAbmelden
            // 
            btnAbmelden.BackColor = Color.LightSteelBlue;
            btnAbmelden.ForeColor = SystemColors.ControlText;
            btnAbmelden.Location = new Point(1,  2);
            btnAbmelden.Name = "btnAbmelden";
            btnAbmelden.Size = new Size(86,  34);
            btnAbmelden.TabIndex = 0;
            btnAbmelden.Text = "Abmelden";
            btnAbmelden.UseVisualStyleBackColor = false;
            btnAbmelden.Click += btnPushButton_Click;
            // 
            // pnView
            // 
            pnView.BackColor = SystemColors.ButtonHighlight;
            pnView.Controls.Add(btnDelArtikel);
            pnView.Controls.Add(btnAddArtikel);
            pnView.Controls.Add(btnArtikelstamm);
            pnView.Controls.Add(btnPGMBack);
            pnView.Controls.Add(lstPositionen);
            pnView.Location = new Point(2,  38);
            pnView.Name = "pnView";
            pnView.Size = new Size(485,  322);
            pnView.TabIndex = 0;
            // 
            // btnDelArtikel
            // 
            btnDelArtikel.BackColor = Color.LightGreen;
            btnDelArtikel.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnDelArtikel.Location = new Point(244,  246);
            btnDelArtikel.Name = "btnDelArtikel";
            btnDelArtikel.Size = new Size(240,  64);
            btnDelArtikel.TabIndex = 25;
            btnDelArtikel.Text = "Artikel entfernen";
            btnDelArtikel.UseVisualStyleBackColor = false;
            btnDelArtikel.Visible = false;
            btnDelArtikel.Click += btnDelArtikel_Click;
            // 
            // btnAddArtikel
            // 
            btnAddArtikel.BackColor = Color.PaleGreen;
            btnAddArtikel.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnAddArtikel.Location = new Point(244,  186);
            btnAddArtikel.Name = "btnAddArtikel";
            btnAddArtikel.Size = new Size(240,  61);
            btnAddArtikel.TabIndex = 3;
            btnAddArtikel.Text = "Artikel hinzufügen";
            btnAddArtikel.UseVisualStyleBackColor = false;
            btnAddArtikel.Visible = false;
            btnAddArtikel.Click += btnAddArtikel_Click;
            // 
            // btnArtikelstamm
            // 
            btnArtikelstamm.BackColor = Color.PaleGreen;
            btnArtikelstamm.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnArtikelstamm.Location = new Point(4,  186);
            btnArtikelstamm.Name = "btnArtikelstamm";
            btnArtikelstamm.Size = new Size(240,  61);
            btnArtikelstamm.TabIndex = 2;
            btnArtikelstamm.Text = "Artikelstamm";
            btnArtikelstamm.UseVisualStyleBackColor = false;
            btnArtikelstamm.Visible = false;
            btnArtikelstamm.Click += btnPushButton_Click;
            // 
            // btnPGMBack
            // 
            btnPGMBack.BackColor = Color.Red;
            btnPGMBack.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnPGMBack.Location = new Point(4,  126);
            btnPGMBack.Name = "btnPGMBack";
            btnPGMBack.Size = new Size(481,  61);
            btnPGMBack.TabIndex = 1;
            btnPGMBack.Text = "PGM zurück";
            btnPGMBack.UseVisualStyleBackColor = false;
            btnPGMBack.Visible = false;
            btnPGMBack.Click += btnPGMBack_Click;
            // 
            // lstPositionen
            // 
            lstPositionen.BackColor = Color.WhiteSmoke;
            lstPositionen.BorderStyle = BorderStyle.None;
            lstPositionen.Columns.AddRange(new ColumnHeader[] { columnHeader1, columnHeader2, columnHeader3, columnHeader4, columnHeader5, columnHeader6, columnHeader7, columnHeader8, columnHeader9, columnHeader10 });
            lstPositionen.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, 238);
            lstPositionen.FullRowSelect = true;
            lstPositionen.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            lstPositionen.Location = new Point(-2,  0);
            lstPositionen.MultiSelect = false;
            lstPositionen.Name = "lstPositionen";
            lstPositionen.Scrollable = false;
            lstPositionen.Size = new Size(490,  322);
            lstPositionen.TabIndex = 0;
            lstPositionen.UseCompatibleStateImageBehavior = false;
            lstPositionen.View = View.Details;
            lstPositionen.ItemSelectionChanged += lstPositionen_ItemSelectionChanged;
            lstPositionen.SelectedIndexChanged += lstPositionen_SelectedIndexChanged;
            lstPositionen.Click += lstPositionen_Click;
            lstPositionen.MouseUp += lstPositionen_MouseUp;
            // 
            // columnHeader1
            // 
            columnHeader1.Text = "Retr";
            columnHeader1.Width = 52;
            // 
            // columnHeader2
            // 
            columnHeader2.Text = "Me";
            columnHeader2.TextAlign = HorizontalAlignment.Center;
            columnHeader2.Width = 35;
            // 
            // columnHeader3
            // 
            columnHeader3.Text = "Arnr";
            columnHeader3.TextAlign = HorizontalAlignment.Center;
            columnHeader3.Width = 52;
            // 
            // columnHeader4
            // 
            columnHeader4.Text = "Bd";
            columnHeader4.Width = 28;
            // 
            // columnHeader5
            // 
            columnHeader5.Text = "Arbez";
            columnHeader5.Width = 137;
            // 
            // columnHeader6
            // 
            columnHeader6.Text = "Preis";
            columnHeader6.TextAlign = HorizontalAlignment.Right;
            columnHeader6.Width = 58;
            // 
            // columnHeader7
            // 
            columnHeader7.Text = "V";
            columnHeader7.TextAlign = HorizontalAlignment.Center;
            columnHeader7.Width = 21;
            // 
            // columnHeader8
            // 
            columnHeader8.Text = "R%";
            columnHeader8.TextAlign = HorizontalAlignment.Center;
            columnHeader8.Width = 38;
            // 
            // columnHeader9
            // 
            columnHeader9.Text = "Betrag";
            columnHeader9.TextAlign = HorizontalAlignment.Center;
            columnHeader9.Width = 56;
            // 
            // columnHeader10
            // 
            columnHeader10.Text = "K";
            columnHeader10.Width = 27;
            // 
            // pnEdit
            // 
            pnEdit.Controls.Add(label3);
            pnEdit.Controls.Add(cboEditBonsort);
            pnEdit.Controls.Add(btnSchließen);
            pnEdit.Controls.Add(lblEditRest);
            pnEdit.Controls.Add(lblRest);
            pnEdit.Controls.Add(button19);
            pnEdit.Controls.Add(button18);
            pnEdit.Controls.Add(btnEditKomma);
            pnEdit.Controls.Add(button16);
            pnEdit.Controls.Add(label5);
            pnEdit.Controls.Add(cboEditPreis);
            pnEdit.Controls.Add(btnEditClear);
            pnEdit.Controls.Add(btnEditOK);
            pnEdit.Controls.Add(btnEditAbbrechen);
            pnEdit.Controls.Add(btnEditRetrLoeschen);
            pnEdit.Controls.Add(btnEditSplitten);
            pnEdit.Controls.Add(btnEditZimmer);
            pnEdit.Controls.Add(txtEditBez);
            pnEdit.Controls.Add(label4);
            pnEdit.Controls.Add(txtEditPreis);
            pnEdit.Controls.Add(lblEditPreis);
            pnEdit.Controls.Add(txtEditMenge);
            pnEdit.Controls.Add(label2);
            pnEdit.Controls.Add(txtEditRetr);
            pnEdit.Controls.Add(label1);
            pnEdit.Controls.Add(btnEditPlusMinus);
            pnEdit.Controls.Add(button5);
            pnEdit.Controls.Add(button6);
            pnEdit.Controls.Add(button7);
            pnEdit.Controls.Add(button8);
            pnEdit.Controls.Add(button9);
            pnEdit.Controls.Add(button10);
            pnEdit.Controls.Add(button11);
            pnEdit.Controls.Add(button12);
            pnEdit.Controls.Add(button13);
            pnEdit.Controls.Add(button14);
            pnEdit.Controls.Add(button4);
            pnEdit.Controls.Add(button3);
            pnEdit.Controls.Add(button2);
            pnEdit.Controls.Add(btnBackSpace);
            pnEdit.Controls.Add(btnSpace);
            pnEdit.Controls.Add(btnUmschalt);
            pnEdit.Controls.Add(btnM);
            pnEdit.Controls.Add(btnN);
            pnEdit.Controls.Add(btnB);
            pnEdit.Controls.Add(btnV);
            pnEdit.Controls.Add(btnC);
            pnEdit.Controls.Add(btnX);
            pnEdit.Controls.Add(btnY);
            pnEdit.Controls.Add(btnP);
            pnEdit.Controls.Add(btnO);
            pnEdit.Controls.Add(btnI);
            pnEdit.Controls.Add(btnU);
            pnEdit.Controls.Add(btnZ);
            pnEdit.Controls.Add(btnT);
            pnEdit.Controls.Add(btnR);
            pnEdit.Controls.Add(btnE);
            pnEdit.Controls.Add(btnW);
            pnEdit.Controls.Add(btnQ);
            pnEdit.Controls.Add(btnL);
            pnEdit.Controls.Add(btnK);
            pnEdit.Controls.Add(btnJ);
            pnEdit.Controls.Add(btnH);
            pnEdit.Controls.Add(btnG);
            pnEdit.Controls.Add(btnF);
            pnEdit.Controls.Add(btnD);
            pnEdit.Controls.Add(btnS);
            pnEdit.Controls.Add(btnA);
            pnEdit.Location = new Point(0,  392);
            pnEdit.Name = "pnEdit";
            pnEdit.Size = new Size(1021,  368);
            pnEdit.TabIndex = 34;
            pnEdit.Visible = false;
            // 
            // label3
            // 
            label3.AutoSize = true;
            label3.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            label3.Location = new Point(630,  8);
            label3.Name = "label3";
            label3.Size = new Size(127,  20);
            label3.TabIndex = 126;
            label3.Text = "Bonsortierung:";
            // 
            // cboEditBonsort
            // 
            cboEditBonsort.DropDownHeight = 200;
            cboEditBonsort.Font = new Font("Microsoft Sans Serif", 20.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            cboEditBonsort.FormattingEnabled = true;
            cboEditBonsort.IntegralHeight = false;
            cboEditBonsort.Items.AddRange(new object[] { "1", "2", "3", "4", "5", "6", "7", "8", "9" });
            cboEditBonsort.Location = new Point(762,  2);
            cboEditBonsort.MaxDropDownItems = 10;
            cboEditBonsort.Name = "cboEditBonsort";
            cboEditBonsort.Size = new Size(254,  39);
            cboEditBonsort.TabIndex = 125;
            cboEditBonsort.MouseClick += cboEditBonsort_MouseClick;
            // 
            // btnSchließen
            // 
            btnSchließen.BackColor = Color.LightSteelBlue;
            btnSchließen.FlatStyle = FlatStyle.Popup;
            btnSchließen.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnSchließen.ForeColor = Color.Black;
            btnSchließen.Location = new Point(884,  308);
            btnSchließen.Name = "btnSchließen";
            btnSchließen.Size = new Size(128,  50);
            btnSchließen.TabIndex = 124;
            btnSchließen.Text = "Schließen";
            btnSchließen.UseVisualStyleBackColor = false;
            btnSchließen.Click += btnSchließen_Click;
            // 
            // lblEditRest
            // 
            lblEditRest.AutoSize = true;
            lblEditRest.ForeColor = Color.Black;
            lblEditRest.Location = new Point(888,  156);
            lblEditRest.Name = "lblEditRest";
            lblEditRest.Size = new Size(35,  13);
            lblEditRest.TabIndex = 123;
            lblEditRest.Text = "label3";
            lblEditRest.Visible = false;
            // 
            // lblRest
            // 
            lblRest.AutoSize = true;
            lblRest.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblRest.ForeColor = Color.Black;
            lblRest.Location = new Point(888,  132);
            lblRest.Name = "lblRest";
            lblRest.Size = new Size(76,  20);
            lblRest.TabIndex = 122;
            lblRest.Text = "Restmg:";
            lblRest.Visible = false;
            // 
            // button19
            // 
            button19.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button19.BackColor = Color.LightSteelBlue;
            button19.FlatStyle = FlatStyle.Popup;
            button19.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button19.ForeColor = Color.Black;
            button19.Location = new Point(653,  129);
            button19.Name = "button19";
            button19.Size = new Size(52,  56);
            button19.TabIndex = 121;
            button19.Text = "*";
            button19.UseVisualStyleBackColor = false;
            button19.Click += btnSpace_Click;
            // 
            // button18
            // 
            button18.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button18.BackColor = Color.LightSteelBlue;
            button18.FlatStyle = FlatStyle.Popup;
            button18.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button18.ForeColor = Color.Black;
            button18.Location = new Point(627,  190);
            button18.Name = "button18";
            button18.Size = new Size(52,  56);
            button18.TabIndex = 120;
            button18.Text = "/";
            button18.UseVisualStyleBackColor = false;
            button18.Click += btnSpace_Click;
            // 
            // btnEditKomma
            // 
            btnEditKomma.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnEditKomma.BackColor = Color.LightSteelBlue;
            btnEditKomma.FlatStyle = FlatStyle.Popup;
            btnEditKomma.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditKomma.ForeColor = Color.Black;
            btnEditKomma.Location = new Point(569,  190);
            btnEditKomma.Name = "btnEditKomma";
            btnEditKomma.Size = new Size(52,  56);
            btnEditKomma.TabIndex = 119;
            btnEditKomma.Text = ",";
            btnEditKomma.UseVisualStyleBackColor = false;
            btnEditKomma.Click += btnSpace_Click;
            // 
            // button16
            // 
            button16.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button16.BackColor = Color.LightSteelBlue;
            button16.FlatStyle = FlatStyle.Popup;
            button16.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button16.ForeColor = Color.Black;
            button16.Location = new Point(511,  190);
            button16.Name = "button16";
            button16.Size = new Size(52,  56);
            button16.TabIndex = 118;
            button16.Text = ".";
            button16.UseVisualStyleBackColor = false;
            button16.Click += btnSpace_Click;
            // 
            // label5
            // 
            label5.AutoSize = true;
            label5.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            label5.ForeColor = Color.Black;
            label5.Location = new Point(888,  72);
            label5.Name = "label5";
            label5.Size = new Size(104,  20);
            label5.TabIndex = 117;
            label5.Text = "Preisebene:";
            label5.Click += btnSpace_Click;
            // 
            // cboEditPreis
            // 
            cboEditPreis.DropDownHeight = 200;
            cboEditPreis.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point,  0);
            cboEditPreis.ForeColor = Color.Black;
            cboEditPreis.FormattingEnabled = true;
            cboEditPreis.IntegralHeight = false;
            cboEditPreis.Items.AddRange(new object[] { "1", "2", "3", "4", "5", "6", "7", "8", "9" });
            cboEditPreis.Location = new Point(886,  94);
            cboEditPreis.MaxDropDownItems = 10;
            cboEditPreis.Name = "cboEditPreis";
            cboEditPreis.Size = new Size(128,  24);
            cboEditPreis.TabIndex = 116;
            cboEditPreis.SelectedIndexChanged += cboEditPreis_SelectedIndexChanged;
            cboEditPreis.Click += cboEditPreis_Click;
            // 
            // btnEditClear
            // 
            btnEditClear.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnEditClear.BackColor = Color.LightSteelBlue;
            btnEditClear.FlatStyle = FlatStyle.Popup;
            btnEditClear.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditClear.ForeColor = Color.Black;
            btnEditClear.Location = new Point(826,  250);
            btnEditClear.Name = "btnEditClear";
            btnEditClear.Size = new Size(52,  56);
            btnEditClear.TabIndex = 115;
            btnEditClear.Tag = "Clear";
            btnEditClear.Text = "C";
            btnEditClear.UseVisualStyleBackColor = false;
            btnEditClear.Click += btnSpace_Click;
            // 
            // btnEditOK
            // 
            btnEditOK.BackColor = Color.LightSteelBlue;
            btnEditOK.FlatStyle = FlatStyle.Popup;
            btnEditOK.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditOK.ForeColor = Color.Black;
            btnEditOK.Location = new Point(712,  308);
            btnEditOK.Name = "btnEditOK";
            btnEditOK.Size = new Size(166,  50);
            btnEditOK.TabIndex = 114;
            btnEditOK.Text = "OK";
            btnEditOK.UseVisualStyleBackColor = false;
            btnEditOK.Click += btnEditOK_Click;
            // 
            // btnEditAbbrechen
            // 
            btnEditAbbrechen.BackColor = Color.LightSteelBlue;
            btnEditAbbrechen.FlatStyle = FlatStyle.Popup;
            btnEditAbbrechen.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditAbbrechen.ForeColor = Color.Black;
            btnEditAbbrechen.Location = new Point(884,  250);
            btnEditAbbrechen.Name = "btnEditAbbrechen";
            btnEditAbbrechen.Size = new Size(128,  56);
            btnEditAbbrechen.TabIndex = 113;
            btnEditAbbrechen.Text = "Abbrechen";
            btnEditAbbrechen.UseVisualStyleBackColor = false;
            btnEditAbbrechen.Click += btnEditAbbrechen_Click;
            // 
            // btnEditRetrLoeschen
            // 
            btnEditRetrLoeschen.BackColor = Color.LightSteelBlue;
            btnEditRetrLoeschen.FlatStyle = FlatStyle.Popup;
            btnEditRetrLoeschen.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditRetrLoeschen.ForeColor = Color.Black;
            btnEditRetrLoeschen.Location = new Point(520,  308);
            btnEditRetrLoeschen.Name = "btnEditRetrLoeschen";
            btnEditRetrLoeschen.Size = new Size(176,  50);
            btnEditRetrLoeschen.TabIndex = 112;
            btnEditRetrLoeschen.Text = "Alle R.träger löschen";
            btnEditRetrLoeschen.UseVisualStyleBackColor = false;
            btnEditRetrLoeschen.Click += btnEditRetrLoeschen_Click;
            // 
            // btnEditSplitten
            // 
            btnEditSplitten.BackColor = Color.LightSteelBlue;
            btnEditSplitten.FlatStyle = FlatStyle.Popup;
            btnEditSplitten.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditSplitten.ForeColor = Color.Black;
            btnEditSplitten.Location = new Point(271,  308);
            btnEditSplitten.Name = "btnEditSplitten";
            btnEditSplitten.Size = new Size(176,  50);
            btnEditSplitten.TabIndex = 111;
            btnEditSplitten.Text = "Menge splitten";
            btnEditSplitten.UseVisualStyleBackColor = false;
            btnEditSplitten.Click += btnEditSplitten_Click;
            // 
            // btnEditZimmer
            // 
            btnEditZimmer.BackColor = Color.LightSteelBlue;
            btnEditZimmer.FlatStyle = FlatStyle.Popup;
            btnEditZimmer.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditZimmer.ForeColor = Color.Black;
            btnEditZimmer.Location = new Point(14,  308);
            btnEditZimmer.Name = "btnEditZimmer";
            btnEditZimmer.Size = new Size(176,  50);
            btnEditZimmer.TabIndex = 110;
            btnEditZimmer.Text = "Zimmer";
            btnEditZimmer.UseVisualStyleBackColor = false;
            btnEditZimmer.Click += btnEditZimmer_Click;
            // 
            // txtEditBez
            // 
            txtEditBez.DecimalKommaDigits = 0;
            txtEditBez.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            txtEditBez.InputType = ExtTextBox.enmInputType.ASCIIOnly;
            txtEditBez.Location = new Point(106,  34);
            txtEditBez.MaxLength = 20;
            txtEditBez.Name = "txtEditBez";
            txtEditBez.OnAcceptMinus = false;
            txtEditBez.OnFocusColor = Color.Empty;
            txtEditBez.OnFocusSelText = false;
            txtEditBez.OnLeaveColor = Color.Empty;
            txtEditBez.PreDecimalKommaDigits = 0;
            txtEditBez.ShortcutsEnabled = false;
            txtEditBez.Size = new Size(197,  26);
            txtEditBez.TabIndex = 109;
            txtEditBez.Tag = "D";
            txtEditBez.MouseClick += txtEditRetr_MouseClick;
            txtEditBez.Enter += txtRetr_Enter;
            txtEditBez.KeyDown += txtEditRetr_KeyDown;
            // 
            // label4
            // 
            label4.AutoSize = true;
            label4.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            label4.Location = new Point(14,  36);
            label4.Name = "label4";
            label4.Size = new Size(45,  20);
            label4.TabIndex = 108;
            label4.Text = "Bez:";
            // 
            // txtEditPreis
            // 
            txtEditPreis.DecimalKommaDigits = 2;
            txtEditPreis.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            txtEditPreis.InputType = ExtTextBox.enmInputType.DecimalOnly;
            txtEditPreis.Location = new Point(505,  2);
            txtEditPreis.MaxLength = 8;
            txtEditPreis.Name = "txtEditPreis";
            txtEditPreis.OnAcceptMinus = false;
            txtEditPreis.OnFocusColor = Color.Empty;
            txtEditPreis.OnFocusSelText = false;
            txtEditPreis.OnLeaveColor = Color.Empty;
            txtEditPreis.PreDecimalKommaDigits = 5;
            txtEditPreis.ShortcutsEnabled = false;
            txtEditPreis.Size = new Size(120,  26);
            txtEditPreis.TabIndex = 107;
            txtEditPreis.Tag = "C";
            txtEditPreis.MouseClick += txtEditRetr_MouseClick;
            txtEditPreis.Enter += txtRetr_Enter;
            txtEditPreis.KeyDown += txtEditRetr_KeyDown;
            // 
            // lblEditPreis
            // 
            lblEditPreis.AutoSize = true;
            lblEditPreis.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblEditPreis.Location = new Point(441,  8);
            lblEditPreis.Name = "lblEditPreis";
            lblEditPreis.Size = new Size(54,  20);
            lblEditPreis.TabIndex = 106;
            lblEditPreis.Text = "Preis:";
            // 
            // txtEditMenge
            // 
            txtEditMenge.DecimalKommaDigits = 3;
            txtEditMenge.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            txtEditMenge.InputType = ExtTextBox.enmInputType.DecimalOnly;
            txtEditMenge.Location = new Point(323,  2);
            txtEditMenge.MaxLength = 8;
            txtEditMenge.Name = "txtEditMenge";
            txtEditMenge.OnAcceptMinus = true;
            txtEditMenge.OnFocusColor = Color.Empty;
            txtEditMenge.OnFocusSelText = false;
            txtEditMenge.OnLeaveColor = Color.Empty;
            txtEditMenge.PreDecimalKommaDigits = 4;
            txtEditMenge.ShortcutsEnabled = false;
            txtEditMenge.Size = new Size(94,  26);
            txtEditMenge.TabIndex = 105;
            txtEditMenge.Tag = "B";
            txtEditMenge.MouseClick += txtEditRetr_MouseClick;
            txtEditMenge.Enter += txtRetr_Enter;
            txtEditMenge.KeyDown += txtEditRetr_KeyDown;
            // 
            // label2
            // 
            label2.AutoSize = true;
            label2.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            label2.Location = new Point(244,  8);
            label2.Name = "label2";
            label2.Size = new Size(68,  20);
            label2.TabIndex = 104;
            label2.Text = "Menge:";
            // 
            // txtEditRetr
            // 
            txtEditRetr.DecimalKommaDigits = 0;
            txtEditRetr.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            txtEditRetr.InputType = ExtTextBox.enmInputType.ASCIIOnly;
            txtEditRetr.Location = new Point(106,  2);
            txtEditRetr.MaxLength = 6;
            txtEditRetr.Name = "txtEditRetr";
            txtEditRetr.OnAcceptMinus = false;
            txtEditRetr.OnFocusColor = Color.Empty;
            txtEditRetr.OnFocusSelText = false;
            txtEditRetr.OnLeaveColor = Color.Empty;
            txtEditRetr.PreDecimalKommaDigits = 0;
            txtEditRetr.ShortcutsEnabled = false;
            txtEditRetr.Size = new Size(120,  26);
            txtEditRetr.TabIndex = 103;
            txtEditRetr.Tag = "A";
            txtEditRetr.MouseClick += txtEditRetr_MouseClick;
            txtEditRetr.Enter += txtRetr_Enter;
            txtEditRetr.KeyDown += txtEditRetr_KeyDown;
            // 
            // btnEditPlusMinus
            // 
            btnEditPlusMinus.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnEditPlusMinus.BackColor = Color.LightSteelBlue;
            btnEditPlusMinus.FlatStyle = FlatStyle.Popup;
            btnEditPlusMinus.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnEditPlusMinus.ForeColor = Color.Black;
            btnEditPlusMinus.Location = new Point(712,  250);
            btnEditPlusMinus.Name = "btnEditPlusMinus";
            btnEditPlusMinus.Size = new Size(53,  56);
            btnEditPlusMinus.TabIndex = 100;
            btnEditPlusMinus.Text = "+/-";
            btnEditPlusMinus.UseVisualStyleBackColor = false;
            btnEditPlusMinus.Click += btnEditPlusMinus_Click;
            // 
            // button5
            // 
            button5.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button5.BackColor = Color.LightSteelBlue;
            button5.FlatStyle = FlatStyle.Popup;
            button5.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button5.ForeColor = Color.Black;
            button5.Location = new Point(768,  250);
            button5.Name = "button5";
            button5.Size = new Size(52,  56);
            button5.TabIndex = 96;
            button5.Text = "0";
            button5.UseVisualStyleBackColor = false;
            button5.Click += btnSpace_Click;
            // 
            // button6
            // 
            button6.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button6.BackColor = Color.LightSteelBlue;
            button6.FlatStyle = FlatStyle.Popup;
            button6.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button6.ForeColor = Color.Black;
            button6.Location = new Point(768,  67);
            button6.Name = "button6";
            button6.Size = new Size(52,  56);
            button6.TabIndex = 91;
            button6.Text = "8";
            button6.UseVisualStyleBackColor = false;
            button6.Click += btnSpace_Click;
            // 
            // button7
            // 
            button7.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button7.BackColor = Color.LightSteelBlue;
            button7.FlatStyle = FlatStyle.Popup;
            button7.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button7.ForeColor = Color.Black;
            button7.Location = new Point(826,  128);
            button7.Name = "button7";
            button7.Size = new Size(52,  56);
            button7.TabIndex = 95;
            button7.Text = "6";
            button7.UseVisualStyleBackColor = false;
            button7.Click += btnSpace_Click;
            // 
            // button8
            // 
            button8.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button8.BackColor = Color.LightSteelBlue;
            button8.FlatStyle = FlatStyle.Popup;
            button8.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button8.ForeColor = Color.Black;
            button8.Location = new Point(768,  128);
            button8.Name = "button8";
            button8.Size = new Size(52,  56);
            button8.TabIndex = 94;
            button8.Text = "5";
            button8.UseVisualStyleBackColor = false;
            button8.Click += btnSpace_Click;
            // 
            // button9
            // 
            button9.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button9.BackColor = Color.LightSteelBlue;
            button9.FlatStyle = FlatStyle.Popup;
            button9.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button9.ForeColor = Color.Black;
            button9.Location = new Point(826,  67);
            button9.Name = "button9";
            button9.Size = new Size(52,  56);
            button9.TabIndex = 92;
            button9.Text = "9";
            button9.UseVisualStyleBackColor = false;
            button9.Click += btnSpace_Click;
            // 
            // button10
            // 
            button10.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button10.BackColor = Color.LightSteelBlue;
            button10.FlatStyle = FlatStyle.Popup;
            button10.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button10.ForeColor = Color.Black;
            button10.Location = new Point(712,  189);
            button10.Name = "button10";
            button10.Size = new Size(52,  56);
            button10.TabIndex = 97;
            button10.Text = "1";
            button10.UseVisualStyleBackColor = false;
            button10.Click += btnSpace_Click;
            // 
            // button11
            // 
            button11.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button11.BackColor = Color.LightSteelBlue;
            button11.FlatStyle = FlatStyle.Popup;
            button11.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button11.ForeColor = Color.Black;
            button11.Location = new Point(712,  67);
            button11.Name = "button11";
            button11.Size = new Size(51,  56);
            button11.TabIndex = 90;
            button11.Text = "7";
            button11.UseVisualStyleBackColor = false;
            button11.Click += btnSpace_Click;
            // 
            // button12
            // 
            button12.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button12.BackColor = Color.LightSteelBlue;
            button12.FlatStyle = FlatStyle.Popup;
            button12.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button12.ForeColor = Color.Black;
            button12.Location = new Point(768,  189);
            button12.Name = "button12";
            button12.Size = new Size(52,  56);
            button12.TabIndex = 98;
            button12.Text = "2";
            button12.UseVisualStyleBackColor = false;
            button12.Click += btnSpace_Click;
            // 
            // button13
            // 
            button13.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button13.BackColor = Color.LightSteelBlue;
            button13.FlatStyle = FlatStyle.Popup;
            button13.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button13.ForeColor = Color.Black;
            button13.Location = new Point(712,  128);
            button13.Name = "button13";
            button13.Size = new Size(52,  56);
            button13.TabIndex = 93;
            button13.Text = "4";
            button13.UseVisualStyleBackColor = false;
            button13.Click += btnSpace_Click;
            // 
            // button14
            // 
            button14.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button14.BackColor = Color.LightSteelBlue;
            button14.FlatStyle = FlatStyle.Popup;
            button14.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button14.ForeColor = Color.Black;
            button14.Location = new Point(826,  189);
            button14.Name = "button14";
            button14.Size = new Size(52,  56);
            button14.TabIndex = 99;
            button14.Text = "3";
            button14.UseVisualStyleBackColor = false;
            button14.Click += btnSpace_Click;
            // 
            // button4
            // 
            button4.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button4.BackColor = Color.LightSteelBlue;
            button4.FlatStyle = FlatStyle.Popup;
            button4.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button4.ForeColor = Color.Black;
            button4.Location = new Point(595,  129);
            button4.Name = "button4";
            button4.Size = new Size(52,  56);
            button4.TabIndex = 89;
            button4.Text = "Ä";
            button4.UseVisualStyleBackColor = false;
            button4.Click += btnSpace_Click;
            // 
            // button3
            // 
            button3.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button3.BackColor = Color.LightSteelBlue;
            button3.FlatStyle = FlatStyle.Popup;
            button3.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button3.ForeColor = Color.Black;
            button3.Location = new Point(561,  68);
            button3.Name = "button3";
            button3.Size = new Size(52,  56);
            button3.TabIndex = 88;
            button3.Text = "Ü";
            button3.UseVisualStyleBackColor = false;
            button3.Click += btnSpace_Click;
            // 
            // button2
            // 
            button2.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button2.BackColor = Color.LightSteelBlue;
            button2.FlatStyle = FlatStyle.Popup;
            button2.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            button2.ForeColor = Color.Black;
            button2.Location = new Point(538,  129);
            button2.Name = "button2";
            button2.Size = new Size(52,  56);
            button2.TabIndex = 87;
            button2.Text = "Ö";
            button2.UseVisualStyleBackColor = false;
            button2.Click += btnSpace_Click;
            // 
            // btnBackSpace
            // 
            btnBackSpace.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnBackSpace.BackColor = Color.LightSteelBlue;
            btnBackSpace.FlatStyle = FlatStyle.Popup;
            btnBackSpace.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnBackSpace.ForeColor = Color.Black;
            btnBackSpace.Location = new Point(617,  67);
            btnBackSpace.Name = "btnBackSpace";
            btnBackSpace.Size = new Size(52,  56);
            btnBackSpace.TabIndex = 86;
            btnBackSpace.Tag = "back";
            btnBackSpace.Text = "<-";
            btnBackSpace.UseVisualStyleBackColor = false;
            btnBackSpace.Click += btnSpace_Click;
            // 
            // btnSpace
            // 
            btnSpace.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnSpace.BackColor = Color.LightSteelBlue;
            btnSpace.FlatStyle = FlatStyle.Popup;
            btnSpace.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnSpace.ForeColor = Color.Black;
            btnSpace.Location = new Point(140,  249);
            btnSpace.Name = "btnSpace";
            btnSpace.Size = new Size(423,  55);
            btnSpace.TabIndex = 85;
            btnSpace.Tag = "space";
            btnSpace.Text = "Leertaste";
            btnSpace.UseVisualStyleBackColor = false;
            btnSpace.Click += btnSpace_Click;
            // 
            // btnUmschalt
            // 
            btnUmschalt.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnUmschalt.BackColor = Color.LightSteelBlue;
            btnUmschalt.FlatStyle = FlatStyle.Popup;
            btnUmschalt.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnUmschalt.ForeColor = Color.Black;
            btnUmschalt.Location = new Point(17,  191);
            btnUmschalt.Name = "btnUmschalt";
            btnUmschalt.Size = new Size(82,  55);
            btnUmschalt.TabIndex = 84;
            btnUmschalt.Text = "Shift";
            btnUmschalt.UseVisualStyleBackColor = false;
            btnUmschalt.Click += btnUmschalt_Click;
            // 
            // btnM
            // 
            btnM.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnM.BackColor = Color.LightSteelBlue;
            btnM.FlatStyle = FlatStyle.Popup;
            btnM.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnM.ForeColor = Color.Black;
            btnM.Location = new Point(453,  190);
            btnM.Name = "btnM";
            btnM.Size = new Size(52,  56);
            btnM.TabIndex = 83;
            btnM.Text = "M";
            btnM.UseVisualStyleBackColor = false;
            btnM.Click += btnSpace_Click;
            // 
            // btnN
            // 
            btnN.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnN.BackColor = Color.LightSteelBlue;
            btnN.FlatStyle = FlatStyle.Popup;
            btnN.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnN.ForeColor = Color.Black;
            btnN.Location = new Point(395,  190);
            btnN.Name = "btnN";
            btnN.Size = new Size(52,  56);
            btnN.TabIndex = 82;
            btnN.Text = "N";
            btnN.UseVisualStyleBackColor = false;
            btnN.Click += btnSpace_Click;
            // 
            // btnB
            // 
            btnB.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnB.BackColor = Color.LightSteelBlue;
            btnB.FlatStyle = FlatStyle.Popup;
            btnB.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnB.ForeColor = Color.Black;
            btnB.Location = new Point(337,  190);
            btnB.Name = "btnB";
            btnB.Size = new Size(52,  56);
            btnB.TabIndex = 81;
            btnB.Text = "B";
            btnB.UseVisualStyleBackColor = false;
            btnB.Click += btnSpace_Click;
            // 
            // btnV
            // 
            btnV.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnV.BackColor = Color.LightSteelBlue;
            btnV.FlatStyle = FlatStyle.Popup;
            btnV.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnV.ForeColor = Color.Black;
            btnV.Location = new Point(279,  190);
            btnV.Name = "btnV";
            btnV.Size = new Size(52,  56);
            btnV.TabIndex = 80;
            btnV.Text = "V";
            btnV.UseVisualStyleBackColor = false;
            btnV.Click += btnSpace_Click;
            // 
            // btnC
            // 
            btnC.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnC.BackColor = Color.LightSteelBlue;
            btnC.FlatStyle = FlatStyle.Popup;
            btnC.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnC.ForeColor = Color.Black;
            btnC.Location = new Point(221,  190);
            btnC.Name = "btnC";
            btnC.Size = new Size(52,  56);
            btnC.TabIndex = 79;
            btnC.Text = "C";
            btnC.UseVisualStyleBackColor = false;
            btnC.Click += btnSpace_Click;
            // 
            // btnX
            // 
            btnX.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnX.BackColor = Color.LightSteelBlue;
            btnX.FlatStyle = FlatStyle.Popup;
            btnX.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnX.ForeColor = Color.Black;
            btnX.Location = new Point(163,  190);
            btnX.Name = "btnX";
            btnX.Size = new Size(52,  56);
            btnX.TabIndex = 78;
            btnX.Text = "X";
            btnX.UseVisualStyleBackColor = false;
            btnX.Click += btnSpace_Click;
            // 
            // btnY
            // 
            btnY.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnY.BackColor = Color.LightSteelBlue;
            btnY.FlatStyle = FlatStyle.Popup;
            btnY.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnY.ForeColor = Color.Black;
            btnY.Location = new Point(106,  190);
            btnY.Name = "btnY";
            btnY.Size = new Size(52,  56);
            btnY.TabIndex = 77;
            btnY.Text = "Y";
            btnY.UseVisualStyleBackColor = false;
            btnY.Click += btnSpace_Click;
            // 
            // btnP
            // 
            btnP.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnP.BackColor = Color.LightSteelBlue;
            btnP.FlatStyle = FlatStyle.Popup;
            btnP.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnP.ForeColor = Color.Black;
            btnP.Location = new Point(505,  68);
            btnP.Name = "btnP";
            btnP.Size = new Size(52,  56);
            btnP.TabIndex = 76;
            btnP.Text = "P";
            btnP.UseVisualStyleBackColor = false;
            btnP.Click += btnSpace_Click;
            // 
            // btnO
            // 
            btnO.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnO.BackColor = Color.LightSteelBlue;
            btnO.FlatStyle = FlatStyle.Popup;
            btnO.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnO.ForeColor = Color.Black;
            btnO.Location = new Point(449,  68);
            btnO.Name = "btnO";
            btnO.Size = new Size(52,  56);
            btnO.TabIndex = 75;
            btnO.Text = "O";
            btnO.UseVisualStyleBackColor = false;
            btnO.Click += btnSpace_Click;
            // 
            // btnI
            // 
            btnI.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnI.BackColor = Color.LightSteelBlue;
            btnI.FlatStyle = FlatStyle.Popup;
            btnI.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnI.ForeColor = Color.Black;
            btnI.Location = new Point(392,  68);
            btnI.Name = "btnI";
            btnI.Size = new Size(52,  56);
            btnI.TabIndex = 74;
            btnI.Text = "I";
            btnI.UseVisualStyleBackColor = false;
            btnI.Click += btnSpace_Click;
            // 
            // btnU
            // 
            btnU.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnU.BackColor = Color.LightSteelBlue;
            btnU.FlatStyle = FlatStyle.Popup;
            btnU.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnU.ForeColor = Color.Black;
            btnU.Location = new Point(336,  68);
            btnU.Name = "btnU";
            btnU.Size = new Size(52,  56);
            btnU.TabIndex = 73;
            btnU.Text = "U";
            btnU.UseVisualStyleBackColor = false;
            btnU.Click += btnSpace_Click;
            // 
            // btnZ
            // 
            btnZ.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnZ.BackColor = Color.LightSteelBlue;
            btnZ.FlatStyle = FlatStyle.Popup;
            btnZ.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnZ.ForeColor = Color.Black;
            btnZ.Location = new Point(280,  68);
            btnZ.Name = "btnZ";
            btnZ.Size = new Size(52,  56);
            btnZ.TabIndex = 72;
            btnZ.Text = "Z";
            btnZ.UseVisualStyleBackColor = false;
            btnZ.Click += btnSpace_Click;
            // 
            // btnT
            // 
            btnT.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnT.BackColor = Color.LightSteelBlue;
            btnT.FlatStyle = FlatStyle.Popup;
            btnT.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnT.ForeColor = Color.Black;
            btnT.Location = new Point(224,  68);
            btnT.Name = "btnT";
            btnT.Size = new Size(52,  56);
            btnT.TabIndex = 71;
            btnT.Text = "T";
            btnT.UseVisualStyleBackColor = false;
            btnT.Click += btnSpace_Click;
            // 
            // btnR
            // 
            btnR.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnR.BackColor = Color.LightSteelBlue;
            btnR.FlatStyle = FlatStyle.Popup;
            btnR.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnR.ForeColor = Color.Black;
            btnR.Location = new Point(168,  68);
            btnR.Name = "btnR";
            btnR.Size = new Size(52,  56);
            btnR.TabIndex = 70;
            btnR.Text = "R";
            btnR.UseVisualStyleBackColor = false;
            btnR.Click += btnSpace_Click;
            // 
            // btnE
            // 
            btnE.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnE.BackColor = Color.LightSteelBlue;
            btnE.FlatStyle = FlatStyle.Popup;
            btnE.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnE.ForeColor = Color.Black;
            btnE.Location = new Point(113,  68);
            btnE.Name = "btnE";
            btnE.Size = new Size(52,  56);
            btnE.TabIndex = 69;
            btnE.Text = "E";
            btnE.UseVisualStyleBackColor = false;
            btnE.Click += btnSpace_Click;
            // 
            // btnW
            // 
            btnW.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnW.BackColor = Color.LightSteelBlue;
            btnW.FlatStyle = FlatStyle.Popup;
            btnW.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnW.ForeColor = Color.Black;
            btnW.Location = new Point(57,  68);
            btnW.Name = "btnW";
            btnW.Size = new Size(52,  56);
            btnW.TabIndex = 68;
            btnW.Text = "W";
            btnW.UseVisualStyleBackColor = false;
            btnW.Click += btnSpace_Click;
            // 
            // btnQ
            // 
            btnQ.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnQ.BackColor = Color.LightSteelBlue;
            btnQ.FlatStyle = FlatStyle.Popup;
            btnQ.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnQ.ForeColor = Color.Black;
            btnQ.Location = new Point(1,  68);
            btnQ.Name = "btnQ";
            btnQ.Size = new Size(52,  56);
            btnQ.TabIndex = 67;
            btnQ.Text = "Q";
            btnQ.UseVisualStyleBackColor = false;
            btnQ.Click += btnSpace_Click;
            // 
            // btnL
            // 
            btnL.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnL.BackColor = Color.LightSteelBlue;
            btnL.FlatStyle = FlatStyle.Popup;
            btnL.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnL.ForeColor = Color.Black;
            btnL.Location = new Point(480,  129);
            btnL.Name = "btnL";
            btnL.Size = new Size(52,  56);
            btnL.TabIndex = 66;
            btnL.Text = "L";
            btnL.UseVisualStyleBackColor = false;
            btnL.Click += btnSpace_Click;
            // 
            // btnK
            // 
            btnK.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnK.BackColor = Color.LightSteelBlue;
            btnK.FlatStyle = FlatStyle.Popup;
            btnK.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnK.ForeColor = Color.Black;
            btnK.Location = new Point(422,  129);
            btnK.Name = "btnK";
            btnK.Size = new Size(52,  56);
            btnK.TabIndex = 65;
            btnK.Text = "K";
            btnK.UseVisualStyleBackColor = false;
            btnK.Click += btnSpace_Click;
            // 
            // btnJ
            // 
            btnJ.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnJ.BackColor = Color.LightSteelBlue;
            btnJ.FlatStyle = FlatStyle.Popup;
            btnJ.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnJ.ForeColor = Color.Black;
            btnJ.Location = new Point(364,  129);
            btnJ.Name = "btnJ";
            btnJ.Size = new Size(52,  56);
            btnJ.TabIndex = 64;
            btnJ.Text = "J";
            btnJ.UseVisualStyleBackColor = false;
            btnJ.Click += btnSpace_Click;
            // 
            // btnH
            // 
            btnH.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnH.BackColor = Color.LightSteelBlue;
            btnH.FlatStyle = FlatStyle.Popup;
            btnH.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnH.ForeColor = Color.Black;
            btnH.Location = new Point(307,  129);
            btnH.Name = "btnH";
            btnH.Size = new Size(52,  56);
            btnH.TabIndex = 63;
            btnH.Text = "H";
            btnH.UseVisualStyleBackColor = false;
            btnH.Click += btnSpace_Click;
            // 
            // btnG
            // 
            btnG.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnG.BackColor = Color.LightSteelBlue;
            btnG.FlatStyle = FlatStyle.Popup;
            btnG.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnG.ForeColor = Color.Black;
            btnG.Location = new Point(249,  129);
            btnG.Name = "btnG";
            btnG.Size = new Size(52,  56);
            btnG.TabIndex = 62;
            btnG.Text = "G";
            btnG.UseVisualStyleBackColor = false;
            btnG.Click += btnSpace_Click;
            // 
            // btnF
            // 
            btnF.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnF.BackColor = Color.LightSteelBlue;
            btnF.FlatStyle = FlatStyle.Popup;
            btnF.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnF.ForeColor = Color.Black;
            btnF.Location = new Point(191,  129);
            btnF.Name = "btnF";
            btnF.Size = new Size(52,  56);
            btnF.TabIndex = 61;
            btnF.Text = "F";
            btnF.UseVisualStyleBackColor = false;
            btnF.Click += btnSpace_Click;
            // 
            // btnD
            // 
            btnD.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnD.BackColor = Color.LightSteelBlue;
            btnD.FlatStyle = FlatStyle.Popup;
            btnD.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnD.ForeColor = Color.Black;
            btnD.Location = new Point(133,  129);
            btnD.Name = "btnD";
            btnD.Size = new Size(52,  56);
            btnD.TabIndex = 60;
            btnD.Text = "D";
            btnD.UseVisualStyleBackColor = false;
            btnD.Click += btnSpace_Click;
            // 
            // btnS
            // 
            btnS.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnS.BackColor = Color.LightSteelBlue;
            btnS.FlatStyle = FlatStyle.Popup;
            btnS.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnS.ForeColor = Color.Black;
            btnS.Location = new Point(75,  129);
            btnS.Name = "btnS";
            btnS.Size = new Size(52,  56);
            btnS.TabIndex = 59;
            btnS.Text = "S";
            btnS.UseVisualStyleBackColor = false;
            btnS.Click += btnSpace_Click;
            // 
            // btnA
            // 
            btnA.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnA.BackColor = Color.LightSteelBlue;
            btnA.FlatStyle = FlatStyle.Popup;
            btnA.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnA.ForeColor = Color.Black;
            btnA.Location = new Point(17,  129);
            btnA.Name = "btnA";
            btnA.Size = new Size(52,  56);
            btnA.TabIndex = 58;
            btnA.Text = "A";
            btnA.UseVisualStyleBackColor = false;
            btnA.Click += btnSpace_Click;
            // 
            // pnSparten
            // 
            pnSparten.BackColor = Color.FromArgb( 231,  235,  239);
            pnSparten.BorderStyle = BorderStyle.FixedSingle;
            pnSparten.Controls.Add(pnBeilKarte);
            pnSparten.Location = new Point(489,  2);
            pnSparten.Name = "pnSparten";
            pnSparten.Size = new Size(534,  158);
            pnSparten.TabIndex = 1;
            // 
            // pnBeilKarte
            // 
            pnBeilKarte.BackColor = Color.Transparent;
            pnBeilKarte.Controls.Add(btnKarte);
            pnBeilKarte.Controls.Add(btnBeilagen);
            pnBeilKarte.Location = new Point(397,  100);
            pnBeilKarte.Name = "pnBeilKarte";
            pnBeilKarte.Size = new Size(136,  57);
            pnBeilKarte.TabIndex = 0;
            pnBeilKarte.Paint += pnBeilKarte_Paint;
            // 
            // btnKarte
            // 
            btnKarte.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnKarte.Location = new Point(71,  0);
            btnKarte.Name = "btnKarte";
            btnKarte.Size = new Size(64,  51);
            btnKarte.TabIndex = 1;
            btnKarte.Text = "Karte";
            btnKarte.UseVisualStyleBackColor = true;
            btnKarte.Click += btnKarte_Click;
            // 
            // btnBeilagen
            // 
            btnBeilagen.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnBeilagen.Location = new Point(3,  0);
            btnBeilagen.Name = "btnBeilagen";
            btnBeilagen.Size = new Size(63,  51);
            btnBeilagen.TabIndex = 0;
            btnBeilagen.Tag = "BEIL";
            btnBeilagen.Text = "button2";
            btnBeilagen.UseVisualStyleBackColor = true;
            btnBeilagen.Click += bsparte_Click;
            // 
            // pnArtikel
            // 
            pnArtikel.BackColor = Color.FromArgb( 231,  235,  239);
            pnArtikel.Location = new Point(490,  KeyValueAlt);
            pnArtikel.Name = "pnArtikel";
            pnArtikel.Size = new Size(534,  600);
            pnArtikel.TabIndex = 2;
            pnArtikel.Click += pnArtikel_Click;
            // 
            // btnEdit
            // 
            btnEdit.BackColor = Color.BlanchedAlmond;
            btnEdit.Location = new Point(99,  6);
            btnEdit.Name = "btnEdit";
            btnEdit.Size = new Size(49,  33);
            btnEdit.TabIndex = 28;
            btnEdit.Text = "Edit";
            btnEdit.UseVisualStyleBackColor = false;
            btnEdit.Click += btnPushButton_Click;
            // 
            // lblSuTisch
            // 
            lblSuTisch.AutoSize = true;
            lblSuTisch.BackColor = Color.WhiteSmoke;
            lblSuTisch.Font = new Font("Microsoft Sans Serif", 18F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblSuTisch.ForeColor = Color.Red;
            lblSuTisch.Location = new Point(148,  7);
            lblSuTisch.Name = "lblSuTisch";
            lblSuTisch.Size = new Size(85,  29);
            lblSuTisch.TabIndex = 30;
            lblSuTisch.Text = "label1";
            // 
            // lblEingabeOK
            // 
            lblEingabeOK.AutoSize = true;
            lblEingabeOK.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblEingabeOK.Location = new Point(136,  10);
            lblEingabeOK.Name = "lblEingabeOK";
            lblEingabeOK.Size = new Size(15,  24);
            lblEingabeOK.TabIndex = 33;
            lblEingabeOK.Text = "l";
            lblEingabeOK.Visible = false;
            // 
            // tmTg
            // 
            tmTg.Interval = 1000;
            tmTg.Tick += tmTg_Tick;
            // 
            // pnInfo
            // 
            pnInfo.BackColor = Color.FromArgb( 231,  235,  239);
            pnInfo.Controls.Add(lblSuTisch2);
            pnInfo.Controls.Add(btnZoom);
            pnInfo.Controls.Add(btnUp);
            pnInfo.Controls.Add(txtEingabe);
            pnInfo.Controls.Add(lblEingabeOK);
            pnInfo.Controls.Add(btnDown);
            pnInfo.Controls.Add(lblSuTisch);
            pnInfo.Controls.Add(btnEdit);
            pnInfo.Location = new Point(1,  354);
            pnInfo.Name = "pnInfo";
            pnInfo.Size = new Size(487,  42);
            pnInfo.TabIndex = 0;
            // 
            // lblSuTisch2
            // 
            lblSuTisch2.AutoSize = true;
            lblSuTisch2.BackColor = Color.WhiteSmoke;
            lblSuTisch2.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblSuTisch2.ForeColor = Color.Red;
            lblSuTisch2.Location = new Point(234,  10);
            lblSuTisch2.Name = "lblSuTisch2";
            lblSuTisch2.Size = new Size(66,  24);
            lblSuTisch2.TabIndex = 35;
            lblSuTisch2.Text = "label1";
            // 
            // btnZoom
            // 
            btnZoom.BackColor = Color.BlanchedAlmond;
            btnZoom.Location = new Point(431,  6);
            btnZoom.Name = "btnZoom";
            btnZoom.Size = new Size(53,  32);
            btnZoom.TabIndex = 34;
            btnZoom.Text = "Zoom";
            btnZoom.UseVisualStyleBackColor = false;
            btnZoom.Click += btnPushButton_Click;
            // 
            // btnUp
            // 
            btnUp.BackgroundImage = Resources.greyscale_6;
            btnUp.BackgroundImageLayout = ImageLayout.Stretch;
            btnUp.FlatStyle = FlatStyle.Popup;
            btnUp.Location = new Point(1,  6);
            btnUp.Name = "btnUp";
            btnUp.Size = new Size(47,  32);
            btnUp.TabIndex = 31;
            btnUp.UseVisualStyleBackColor = true;
            btnUp.Click += btnAuf_Click;
            // 
            // txtEingabe
            // 
            txtEingabe.DecimalKommaDigits = 3;
            txtEingabe.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            txtEingabe.InputType = ExtTextBox.enmInputType.All;
            txtEingabe.Location = new Point(322,  7);
            txtEingabe.MaxLength = 20;
            txtEingabe.Name = "txtEingabe";
            txtEingabe.OnAcceptMinus = true;
            txtEingabe.OnFocusColor = Color.Empty;
            txtEingabe.OnFocusSelText = false;
            txtEingabe.OnLeaveColor = Color.Empty;
            txtEingabe.PreDecimalKommaDigits = 19;
            txtEingabe.ShortcutsEnabled = false;
            txtEingabe.Size = new Size(105,  29);
            txtEingabe.TabIndex = 29;
            txtEingabe.TextChanged += txtEingabe_TextChanged;
            txtEingabe.Enter += txtEingabe_Enter;
            txtEingabe.KeyDown += txtEingabe_KeyDown;
            txtEingabe.Leave += txtEingabe_Leave;
            // 
            // btnDown
            // 
            btnDown.BackgroundImage = Resources.greyscale_5;
            btnDown.BackgroundImageLayout = ImageLayout.Stretch;
            btnDown.FlatStyle = FlatStyle.Popup;
            btnDown.Location = new Point(48,  6);
            btnDown.Name = "btnDown";
            btnDown.Size = new Size(47,  32);
            btnDown.TabIndex = 32;
            btnDown.UseVisualStyleBackColor = true;
            btnDown.Click += btnDown_Click;
            // 
            // tgChipleser
            // 
            tgChipleser.Interval = 300;
            tgChipleser.Tick += tgChipleser_Tick;
            // 
            // tmClickBuffer
            // 
            tmClickBuffer.Interval = 5;
            tmClickBuffer.Tick += tmClickBuffer_Tick;
            // 
            // lstMBDisp
            // 
            lstMBDisp.BackColor = Color.WhiteSmoke;
            lstMBDisp.BorderStyle = BorderStyle.None;
            lstMBDisp.Columns.AddRange(new ColumnHeader[] { Menge, Bez });
            lstMBDisp.Dock = DockStyle.Bottom;
            lstMBDisp.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, 238);
            lstMBDisp.FullRowSelect = true;
            lstMBDisp.GridLines = true;
            lstMBDisp.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            lstMBDisp.HideSelection = false;
            lstMBDisp.Location = new Point(0,  2);
            lstMBDisp.MultiSelect = false;
            lstMBDisp.Name = "lstMBDisp";
            lstMBDisp.Scrollable = false;
            lstMBDisp.Size = new Size(534,  587);
            lstMBDisp.TabIndex = 35;
            lstMBDisp.UseCompatibleStateImageBehavior = false;
            lstMBDisp.View = View.Details;
            // 
            // Menge
            // 
            Menge.Text = "Menge";
            Menge.Width = 100;
            // 
            // Bez
            // 
            Bez.Text = "Bezeichnung";
            Bez.Width = 400;
            // 
            // pnMBDisp
            // 
            pnMBDisp.BackColor = Color.FromArgb( 231,  235,  239);
            pnMBDisp.Controls.Add(btnMBOk);
            pnMBDisp.Controls.Add(btnMBCancel);
            pnMBDisp.Controls.Add(lstMBDisp);
            pnMBDisp.Location = new Point(488,  KeyValueAlt);
            pnMBDisp.Name = "pnMBDisp";
            pnMBDisp.Size = new Size(534,  589);
            pnMBDisp.TabIndex = 35;
            pnMBDisp.Visible = false;
            // 
            // btnMBOk
            // 
            btnMBOk.BackColor = Color.Transparent;
            btnMBOk.DefaultStyle.BackColor1 = Color.LightSteelBlue;
            btnMBOk.DefaultStyle.BackColor2 = Color.LightSteelBlue;
            btnMBOk.DefaultStyle.FillMode = LinearGradientMode.Horizontal;
            btnMBOk.DefaultStyle.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnMBOk.DefaultStyle.GlowColor = Color.LightSteelBlue;
            btnMBOk.DefaultStyle.GlowOpacity =  120;
            btnMBOk.DefaultStyle.HighLightColor = Color.LightSteelBlue;
            btnMBOk.DefaultStyle.HightLightOpacity1 =  200;
            btnMBOk.DefaultStyle.HightLightOpacity2 =  150;
            btnMBOk.DefaultStyle.InnerBorderColor = Color.LightSteelBlue;
            btnMBOk.DefaultStyle.InnerBorderOpacity =  200;
            btnMBOk.DefaultStyle.OuterBorderColor = Color.LightSteelBlue;
            btnMBOk.DefaultStyle.TextColor = SystemColors.ControlText;
            btnMBOk.DialogResult = DialogResult.None;
            btnMBOk.DisabledStyle.BackColor1 = SystemColors.ButtonFace;
            btnMBOk.DisabledStyle.BackColor2 = SystemColors.ButtonFace;
            btnMBOk.DisabledStyle.FillMode = LinearGradientMode.Horizontal;
            btnMBOk.DisabledStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBOk.DisabledStyle.GlowColor = SystemColors.ControlLightLight;
            btnMBOk.DisabledStyle.GlowOpacity =  0;
            btnMBOk.DisabledStyle.HighLightColor = SystemColors.ControlLightLight;
            btnMBOk.DisabledStyle.HightLightOpacity1 =  0;
            btnMBOk.DisabledStyle.HightLightOpacity2 =  0;
            btnMBOk.DisabledStyle.InnerBorderColor = SystemColors.ControlLightLight;
            btnMBOk.DisabledStyle.InnerBorderOpacity =  200;
            btnMBOk.DisabledStyle.OuterBorderColor = SystemColors.ControlDarkDark;
            btnMBOk.DisabledStyle.TextColor = SystemColors.GrayText;
            btnMBOk.FocusCueColor = SystemColors.ControlText;
            btnMBOk.Image = null;
            btnMBOk.ImageAlignment = SBButton.Alignment.BottomLeft;
            btnMBOk.Location = new Point(309,  518);
            btnMBOk.MouseDownStyle.BackColor1 = SystemColors.ButtonFace;
            btnMBOk.MouseDownStyle.BackColor2 = SystemColors.ControlDark;
            btnMBOk.MouseDownStyle.FillMode = LinearGradientMode.Vertical;
            btnMBOk.MouseDownStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBOk.MouseDownStyle.GlowColor = SystemColors.ControlLightLight;
            btnMBOk.MouseDownStyle.GlowOpacity =  120;
            btnMBOk.MouseDownStyle.HighLightColor = SystemColors.ControlLightLight;
            btnMBOk.MouseDownStyle.HightLightOpacity1 =  200;
            btnMBOk.MouseDownStyle.HightLightOpacity2 =  150;
            btnMBOk.MouseDownStyle.InnerBorderColor = SystemColors.ControlLightLight;
            btnMBOk.MouseDownStyle.InnerBorderOpacity =  200;
            btnMBOk.MouseDownStyle.OuterBorderColor = SystemColors.ControlDarkDark;
            btnMBOk.MouseDownStyle.TextColor = SystemColors.ControlText;
            btnMBOk.MouseOverStyle.BackColor1 = SystemColors.ButtonFace;
            btnMBOk.MouseOverStyle.BackColor2 = SystemColors.ControlLightLight;
            btnMBOk.MouseOverStyle.FillMode = LinearGradientMode.Vertical;
            btnMBOk.MouseOverStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBOk.MouseOverStyle.GlowColor = SystemColors.ControlLightLight;
            btnMBOk.MouseOverStyle.GlowOpacity =  120;
            btnMBOk.MouseOverStyle.HighLightColor = SystemColors.ControlLightLight;
            btnMBOk.MouseOverStyle.HightLightOpacity1 =  200;
            btnMBOk.MouseOverStyle.HightLightOpacity2 =  150;
            btnMBOk.MouseOverStyle.InnerBorderColor = SystemColors.ControlLightLight;
            btnMBOk.MouseOverStyle.InnerBorderOpacity =  200;
            btnMBOk.MouseOverStyle.OuterBorderColor = SystemColors.ControlDarkDark;
            btnMBOk.MouseOverStyle.TextColor = SystemColors.ControlText;
            btnMBOk.Name = "btnMBOk";
            btnMBOk.RoundedCorners = true;
            btnMBOk.ShowFocusCue = true;
            btnMBOk.Size = new Size(207,  55);
            btnMBOk.TabIndex = 37;
            btnMBOk.Tag2 = null;
            btnMBOk.Text = "Übernehmen";
            btnMBOk.Click += btnMBOk_Click;
            // 
            // btnMBCancel
            // 
            btnMBCancel.BackColor = Color.Transparent;
            btnMBCancel.DefaultStyle.BackColor1 = Color.LightSteelBlue;
            btnMBCancel.DefaultStyle.BackColor2 = Color.LightSteelBlue;
            btnMBCancel.DefaultStyle.FillMode = LinearGradientMode.Horizontal;
            btnMBCancel.DefaultStyle.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnMBCancel.DefaultStyle.GlowColor = Color.LightSteelBlue;
            btnMBCancel.DefaultStyle.GlowOpacity =  120;
            btnMBCancel.DefaultStyle.HighLightColor = Color.LightSteelBlue;
            btnMBCancel.DefaultStyle.HightLightOpacity1 =  0;
            btnMBCancel.DefaultStyle.HightLightOpacity2 =  0;
            btnMBCancel.DefaultStyle.InnerBorderColor = Color.LightSteelBlue;
            btnMBCancel.DefaultStyle.InnerBorderOpacity =  200;
            btnMBCancel.DefaultStyle.OuterBorderColor = Color.LightSteelBlue;
            btnMBCancel.DefaultStyle.TextColor = SystemColors.ControlText;
            btnMBCancel.DialogResult = DialogResult.None;
            btnMBCancel.DisabledStyle.BackColor1 = SystemColors.ButtonFace;
            btnMBCancel.DisabledStyle.BackColor2 = SystemColors.ButtonFace;
            btnMBCancel.DisabledStyle.FillMode = LinearGradientMode.Horizontal;
            btnMBCancel.DisabledStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBCancel.DisabledStyle.GlowColor = SystemColors.ControlLightLight;
            btnMBCancel.DisabledStyle.GlowOpacity =  0;
            btnMBCancel.DisabledStyle.HighLightColor = SystemColors.ControlLightLight;
            btnMBCancel.DisabledStyle.HightLightOpacity1 =  0;
            btnMBCancel.DisabledStyle.HightLightOpacity2 =  0;
            btnMBCancel.DisabledStyle.InnerBorderColor = SystemColors.ControlLightLight;
            btnMBCancel.DisabledStyle.InnerBorderOpacity =  200;
            btnMBCancel.DisabledStyle.OuterBorderColor = SystemColors.ControlDarkDark;
            btnMBCancel.DisabledStyle.TextColor = SystemColors.GrayText;
            btnMBCancel.FocusCueColor = SystemColors.ControlText;
            btnMBCancel.Image = null;
            btnMBCancel.ImageAlignment = SBButton.Alignment.BottomLeft;
            btnMBCancel.Location = new Point(26,  518);
            btnMBCancel.MouseDownStyle.BackColor1 = SystemColors.ButtonFace;
            btnMBCancel.MouseDownStyle.BackColor2 = SystemColors.ControlDark;
            btnMBCancel.MouseDownStyle.FillMode = LinearGradientMode.Vertical;
            btnMBCancel.MouseDownStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBCancel.MouseDownStyle.GlowColor = SystemColors.ControlLightLight;
            btnMBCancel.MouseDownStyle.GlowOpacity =  120;
            btnMBCancel.MouseDownStyle.HighLightColor = SystemColors.ControlLightLight;
            btnMBCancel.MouseDownStyle.HightLightOpacity1 =  200;
            btnMBCancel.MouseDownStyle.HightLightOpacity2 =  150;
            btnMBCancel.MouseDownStyle.InnerBorderColor = SystemColors.ControlLightLight;
            btnMBCancel.MouseDownStyle.InnerBorderOpacity =  200;
            btnMBCancel.MouseDownStyle.OuterBorderColor = SystemColors.ControlDarkDark;
            btnMBCancel.MouseDownStyle.TextColor = SystemColors.ControlText;
            btnMBCancel.MouseOverStyle.BackColor1 = SystemColors.ButtonFace;
            btnMBCancel.MouseOverStyle.BackColor2 = SystemColors.ControlLightLight;
            btnMBCancel.MouseOverStyle.FillMode = LinearGradientMode.Vertical;
            btnMBCancel.MouseOverStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBCancel.MouseOverStyle.GlowColor = SystemColors.ControlLightLight;
            btnMBCancel.MouseOverStyle.GlowOpacity =  120;
            btnMBCancel.MouseOverStyle.HighLightColor = SystemColors.ControlLightLight;
            btnMBCancel.MouseOverStyle.HightLightOpacity1 =  200;
            btnMBCancel.MouseOverStyle.HightLightOpacity2 =  150;
            btnMBCancel.MouseOverStyle.InnerBorderColor = SystemColors.ControlLightLight;
            btnMBCancel.MouseOverStyle.InnerBorderOpacity =  200;
            btnMBCancel.MouseOverStyle.OuterBorderColor = SystemColors.ControlDarkDark;
            btnMBCancel.MouseOverStyle.TextColor = SystemColors.ControlText;
            btnMBCancel.Name = "btnMBCancel";
            btnMBCancel.RoundedCorners = true;
            btnMBCancel.ShowFocusCue = true;
            btnMBCancel.Size = new Size(207,  55);
            btnMBCancel.TabIndex = 36;
            btnMBCancel.Tag2 = null;
            btnMBCancel.Text = "Schließen";
            btnMBCancel.Click += sbButton1_Click;
            // 
            // slResizer1
            // 
            sLControl1.Control = label1;
            slResizer1.Controls.Add(sLControl1);
            slResizer1.Controls.Add(sLControl2);
            slResizer1.MainContainer = this;
            slResizer1.MainContainerStartSize = new Size(1024,  768);
            slResizer1.AfterResize += slResizer1_AfterResize;
            // 
            // pnAddArtikel
            // 
            pnAddArtikel.Controls.Add(pnArSelect2);
            pnAddArtikel.Controls.Add(dvArtikel);
            pnAddArtikel.Controls.Add(btnClose);
            pnAddArtikel.Location = new Point(490,  6);
            pnAddArtikel.Name = "pnAddArtikel";
            pnAddArtikel.Size = new Size(484,  762);
            pnAddArtikel.TabIndex = 36;
            pnAddArtikel.Visible = false;
            // 
            // pnArSelect2
            // 
            pnArSelect2.Controls.Add(panel1);
            pnArSelect2.Controls.Add(btnArClear);
            pnArSelect2.Controls.Add(txtSelectArbez);
            pnArSelect2.Controls.Add(label6);
            pnArSelect2.Controls.Add(txtSelectKarte);
            pnArSelect2.Controls.Add(label7);
            pnArSelect2.Location = new Point(1,  3);
            pnArSelect2.Name = "pnArSelect2";
            pnArSelect2.Size = new Size(482,  218);
            pnArSelect2.TabIndex = 32;
            // 
            // panel1
            // 
            panel1.Controls.Add(button1);
            panel1.Controls.Add(btnArsemi);
            panel1.Controls.Add(btnArue);
            panel1.Controls.Add(btnArae);
            panel1.Controls.Add(btnArkom);
            panel1.Controls.Add(btnArm);
            panel1.Controls.Add(btnArn);
            panel1.Controls.Add(btnArb);
            panel1.Controls.Add(btnArv);
            panel1.Controls.Add(btnArc);
            panel1.Controls.Add(btnArx);
            panel1.Controls.Add(btnAry);
            panel1.Controls.Add(btnAroe);
            panel1.Controls.Add(btnArl);
            panel1.Controls.Add(btnArk);
            panel1.Controls.Add(btnArj);
            panel1.Controls.Add(btnArh);
            panel1.Controls.Add(btnArg);
            panel1.Controls.Add(btnArf);
            panel1.Controls.Add(btnArd);
            panel1.Controls.Add(btnArs);
            panel1.Controls.Add(btnAra);
            panel1.Controls.Add(btnArp);
            panel1.Controls.Add(btnAro);
            panel1.Controls.Add(btnAri);
            panel1.Controls.Add(btnAru);
            panel1.Controls.Add(btnArz);
            panel1.Controls.Add(btnArt);
            panel1.Controls.Add(btnArr);
            panel1.Controls.Add(btnAre);
            panel1.Controls.Add(btnArw);
            panel1.Controls.Add(btnArq);
            panel1.Location = new Point(2,  86);
            panel1.Name = "panel1";
            panel1.Size = new Size(478,  126);
            panel1.TabIndex = 25;
            // 
            // button1
            // 
            button1.Location = new Point(396,  83);
            button1.Name = "button1";
            button1.Size = new Size(42,  36);
            button1.TabIndex = 31;
            button1.Tag = "BACK";
            button1.Text = "<-";
            button1.UseVisualStyleBackColor = true;
            button1.Click += btnArq_Click;
            // 
            // btnArsemi
            // 
            btnArsemi.Location = new Point(354,  83);
            btnArsemi.Name = "btnArsemi";
            btnArsemi.Size = new Size(42,  36);
            btnArsemi.TabIndex = 30;
            btnArsemi.Text = ";";
            btnArsemi.UseVisualStyleBackColor = true;
            btnArsemi.Click += btnArq_Click;
            // 
            // btnArue
            // 
            btnArue.Location = new Point(416,  8);
            btnArue.Name = "btnArue";
            btnArue.Size = new Size(42,  36);
            btnArue.TabIndex = 29;
            btnArue.Text = "ü";
            btnArue.UseVisualStyleBackColor = true;
            btnArue.Click += btnArq_Click;
            // 
            // btnArae
            // 
            btnArae.Location = new Point(423,  46);
            btnArae.Name = "btnArae";
            btnArae.Size = new Size(42,  36);
            btnArae.TabIndex = 28;
            btnArae.Text = "ä";
            btnArae.UseVisualStyleBackColor = true;
            btnArae.Click += btnArq_Click;
            // 
            // btnArkom
            // 
            btnArkom.Location = new Point(312,  83);
            btnArkom.Name = "btnArkom";
            btnArkom.Size = new Size(42,  36);
            btnArkom.TabIndex = 27;
            btnArkom.Text = ",";
            btnArkom.UseVisualStyleBackColor = true;
            btnArkom.Click += btnArq_Click;
            // 
            // btnArm
            // 
            btnArm.Location = new Point(270,  83);
            btnArm.Name = "btnArm";
            btnArm.Size = new Size(42,  36);
            btnArm.TabIndex = 26;
            btnArm.Text = "m";
            btnArm.UseVisualStyleBackColor = true;
            btnArm.Click += btnArq_Click;
            // 
            // btnArn
            // 
            btnArn.Location = new Point(228,  83);
            btnArn.Name = "btnArn";
            btnArn.Size = new Size(42,  36);
            btnArn.TabIndex = 25;
            btnArn.Text = "n";
            btnArn.UseVisualStyleBackColor = true;
            btnArn.Click += btnArq_Click;
            // 
            // btnArb
            // 
            btnArb.Location = new Point(187,  83);
            btnArb.Name = "btnArb";
            btnArb.Size = new Size(42,  36);
            btnArb.TabIndex = 24;
            btnArb.Text = "b";
            btnArb.UseVisualStyleBackColor = true;
            btnArb.Click += btnArq_Click;
            // 
            // btnArv
            // 
            btnArv.Location = new Point(146,  83);
            btnArv.Name = "btnArv";
            btnArv.Size = new Size(42,  36);
            btnArv.TabIndex = 23;
            btnArv.Text = "v";
            btnArv.UseVisualStyleBackColor = true;
            btnArv.Click += btnArq_Click;
            // 
            // btnArc
            // 
            btnArc.Location = new Point(106,  83);
            btnArc.Name = "btnArc";
            btnArc.Size = new Size(42,  36);
            btnArc.TabIndex = 22;
            btnArc.Text = "c";
            btnArc.UseVisualStyleBackColor = true;
            btnArc.Click += btnArq_Click;
            // 
            // btnArx
            // 
            btnArx.Location = new Point(65,  83);
            btnArx.Name = "btnArx";
            btnArx.Size = new Size(42,  36);
            btnArx.TabIndex = 21;
            btnArx.Text = "x";
            btnArx.UseVisualStyleBackColor = true;
            btnArx.Click += btnArq_Click;
            // 
            // btnAry
            // 
            btnAry.Location = new Point(24,  83);
            btnAry.Name = "btnAry";
            btnAry.Size = new Size(42,  36);
            btnAry.TabIndex = 20;
            btnAry.Text = "y";
            btnAry.UseVisualStyleBackColor = true;
            btnAry.Click += btnArq_Click;
            // 
            // btnAroe
            // 
            btnAroe.Location = new Point(381,  46);
            btnAroe.Name = "btnAroe";
            btnAroe.Size = new Size(42,  36);
            btnAroe.TabIndex = 19;
            btnAroe.Text = "ö";
            btnAroe.UseVisualStyleBackColor = true;
            btnAroe.Click += btnArq_Click;
            // 
            // btnArl
            // 
            btnArl.Location = new Point(338,  46);
            btnArl.Name = "btnArl";
            btnArl.Size = new Size(42,  36);
            btnArl.TabIndex = 18;
            btnArl.Text = "l";
            btnArl.UseVisualStyleBackColor = true;
            btnArl.Click += btnArq_Click;
            // 
            // btnArk
            // 
            btnArk.Location = new Point(296,  46);
            btnArk.Name = "btnArk";
            btnArk.Size = new Size(42,  36);
            btnArk.TabIndex = 17;
            btnArk.Text = "k";
            btnArk.UseVisualStyleBackColor = true;
            btnArk.Click += btnArq_Click;
            // 
            // btnArj
            // 
            btnArj.Location = new Point(255,  46);
            btnArj.Name = "btnArj";
            btnArj.Size = new Size(42,  36);
            btnArj.TabIndex = 16;
            btnArj.Text = "j";
            btnArj.UseVisualStyleBackColor = true;
            btnArj.Click += btnArq_Click;
            // 
            // btnArh
            // 
            btnArh.Location = new Point(213,  46);
            btnArh.Name = "btnArh";
            btnArh.Size = new Size(42,  36);
            btnArh.TabIndex = 15;
            btnArh.Text = "h";
            btnArh.UseVisualStyleBackColor = true;
            btnArh.Click += btnArq_Click;
            // 
            // btnArg
            // 
            btnArg.Location = new Point(172,  46);
            btnArg.Name = "btnArg";
            btnArg.Size = new Size(42,  36);
            btnArg.TabIndex = 14;
            btnArg.Text = "g";
            btnArg.UseVisualStyleBackColor = true;
            btnArg.Click += btnArq_Click;
            // 
            // btnArf
            // 
            btnArf.Location = new Point(131,  46);
            btnArf.Name = "btnArf";
            btnArf.Size = new Size(42,  36);
            btnArf.TabIndex = 13;
            btnArf.Text = "f";
            btnArf.UseVisualStyleBackColor = true;
            btnArf.Click += btnArq_Click;
            // 
            // btnArd
            // 
            btnArd.Location = new Point(90,  46);
            btnArd.Name = "btnArd";
            btnArd.Size = new Size(42,  36);
            btnArd.TabIndex = 12;
            btnArd.Text = "d";
            btnArd.UseVisualStyleBackColor = true;
            btnArd.Click += btnArq_Click;
            // 
            // btnArs
            // 
            btnArs.Location = new Point(49,  46);
            btnArs.Name = "btnArs";
            btnArs.Size = new Size(42,  36);
            btnArs.TabIndex = 11;
            btnArs.Text = "s";
            btnArs.UseVisualStyleBackColor = true;
            btnArs.Click += btnArq_Click;
            // 
            // btnAra
            // 
            btnAra.Location = new Point(8,  46);
            btnAra.Name = "btnAra";
            btnAra.Size = new Size(42,  36);
            btnAra.TabIndex = 10;
            btnAra.Text = "a";
            btnAra.UseVisualStyleBackColor = true;
            btnAra.Click += btnArq_Click;
            // 
            // btnArp
            // 
            btnArp.Location = new Point(374,  8);
            btnArp.Name = "btnArp";
            btnArp.Size = new Size(42,  36);
            btnArp.TabIndex = 9;
            btnArp.Text = "p";
            btnArp.UseVisualStyleBackColor = true;
            btnArp.Click += btnArq_Click;
            // 
            // btnAro
            // 
            btnAro.Location = new Point(332,  8);
            btnAro.Name = "btnAro";
            btnAro.Size = new Size(42,  36);
            btnAro.TabIndex = 8;
            btnAro.Text = "o";
            btnAro.UseVisualStyleBackColor = true;
            btnAro.Click += btnArq_Click;
            // 
            // btnAri
            // 
            btnAri.Location = new Point(290,  8);
            btnAri.Name = "btnAri";
            btnAri.Size = new Size(42,  36);
            btnAri.TabIndex = 7;
            btnAri.Text = "i";
            btnAri.UseVisualStyleBackColor = true;
            btnAri.Click += btnArq_Click;
            // 
            // btnAru
            // 
            btnAru.Location = new Point(248,  8);
            btnAru.Name = "btnAru";
            btnAru.Size = new Size(42,  36);
            btnAru.TabIndex = 6;
            btnAru.Text = "u";
            btnAru.UseVisualStyleBackColor = true;
            btnAru.Click += btnArq_Click;
            // 
            // btnArz
            // 
            btnArz.Location = new Point(206,  8);
            btnArz.Name = "btnArz";
            btnArz.Size = new Size(42,  36);
            btnArz.TabIndex = 5;
            btnArz.Text = "z";
            btnArz.UseVisualStyleBackColor = true;
            btnArz.Click += btnArq_Click;
            // 
            // btnArt
            // 
            btnArt.Location = new Point(165,  8);
            btnArt.Name = "btnArt";
            btnArt.Size = new Size(42,  36);
            btnArt.TabIndex = 4;
            btnArt.Text = "t";
            btnArt.UseVisualStyleBackColor = true;
            btnArt.Click += btnArq_Click;
            // 
            // btnArr
            // 
            btnArr.Location = new Point(124,  8);
            btnArr.Name = "btnArr";
            btnArr.Size = new Size(42,  36);
            btnArr.TabIndex = 3;
            btnArr.Text = "r";
            btnArr.UseVisualStyleBackColor = true;
            btnArr.Click += btnArq_Click;
            // 
            // btnAre
            // 
            btnAre.Location = new Point(83,  8);
            btnAre.Name = "btnAre";
            btnAre.Size = new Size(42,  36);
            btnAre.TabIndex = 2;
            btnAre.Text = "e";
            btnAre.UseVisualStyleBackColor = true;
            btnAre.Click += btnArq_Click;
            // 
            // btnArw
            // 
            btnArw.Location = new Point(42,  8);
            btnArw.Name = "btnArw";
            btnArw.Size = new Size(42,  36);
            btnArw.TabIndex = 1;
            btnArw.Text = "w";
            btnArw.UseVisualStyleBackColor = true;
            btnArw.Click += btnArq_Click;
            // 
            // btnArq
            // 
            btnArq.Location = new Point(2,  8);
            btnArq.Name = "btnArq";
            btnArq.Size = new Size(42,  36);
            btnArq.TabIndex = 0;
            btnArq.Text = "q";
            btnArq.UseVisualStyleBackColor = true;
            btnArq.Click += btnArq_Click;
            // 
            // btnArClear
            // 
            btnArClear.Location = new Point(368,  18);
            btnArClear.Name = "btnArClear";
            btnArClear.Size = new Size(54,  36);
            btnArClear.TabIndex = 31;
            btnArClear.Text = "C";
            btnArClear.UseVisualStyleBackColor = true;
            btnArClear.Click += btnArClear_Click;
            // 
            // txtSelectArbez
            // 
            txtSelectArbez.CharacterCasing = CharacterCasing.Lower;
            txtSelectArbez.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point,  0);
            txtSelectArbez.Location = new Point(18,  26);
            txtSelectArbez.Name = "txtSelectArbez";
            txtSelectArbez.Size = new Size(206,  26);
            txtSelectArbez.TabIndex = 2;
            txtSelectArbez.TextChanged += textBox1_TextChanged;
            txtSelectArbez.Enter += txtSelectArbez_Enter;
            // 
            // label6
            // 
            label6.AutoSize = true;
            label6.Location = new Point(18,  8);
            label6.Name = "label6";
            label6.Size = new Size(97,  13);
            label6.TabIndex = 3;
            label6.Text = "Artikelbezeichnung";
            // 
            // txtSelectKarte
            // 
            txtSelectKarte.CharacterCasing = CharacterCasing.Upper;
            txtSelectKarte.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point,  0);
            txtSelectKarte.Location = new Point(240,  26);
            txtSelectKarte.Name = "txtSelectKarte";
            txtSelectKarte.Size = new Size(120,  26);
            txtSelectKarte.TabIndex = 4;
            txtSelectKarte.TextChanged += textBox1_TextChanged;
            txtSelectKarte.Enter += txtSelectArbez_Enter;
            // 
            // label7
            // 
            label7.AutoSize = true;
            label7.Location = new Point(242,  8);
            label7.Name = "label7";
            label7.Size = new Size(32,  13);
            label7.TabIndex = 5;
            label7.Text = "Karte";
            // 
            // dvArtikel
            // 
            dvArtikel.AllowUserToAddRows = false;
            dvArtikel.AllowUserToDeleteRows = false;
            dvArtikel.BackgroundColor = Color.WhiteSmoke;
            dvArtikel.CellBorderStyle = DataGridViewCellBorderStyle.Raised;
            dvArtikel.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = SystemColors.Window;
            dataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            dataGridViewCellStyle1.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle1.SelectionBackColor = Color.SandyBrown;
            dataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = DataGridViewTriState.False;
            dvArtikel.DefaultCellStyle = dataGridViewCellStyle1;
            dvArtikel.GridColor = Color.Red;
            dvArtikel.Location = new Point(2,  218);
            dvArtikel.MultiSelect = false;
            dvArtikel.Name = "dvArtikel";
            dvArtikel.ReadOnly = true;
            dvArtikel.RowTemplate.DefaultCellStyle.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            dvArtikel.RowTemplate.Height =  26;
            dvArtikel.RowTemplate.Resizable = DataGridViewTriState.True;
            dvArtikel.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dvArtikel.Size = new Size(478,  476);
            dvArtikel.TabIndex = 23;
            dvArtikel.SelectionChanged += dvArtikel_SelectionChanged;
            // 
            // btnClose
            // 
            btnClose.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnClose.Location = new Point(310,  694);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(170,  67);
            btnClose.TabIndex = 1;
            btnClose.Text = "Schließen";
            btnClose.UseVisualStyleBackColor = true;
            btnClose.Click += btnClose_Click;
            // 
            // picPos2
            // 
            picPos2.Location = new Point(2,  129);
            picPos2.Name = "picPos2";
            picPos2.Size = new Size(96,  43);
            picPos2.TabIndex = 45;
            picPos2.TabStop = false;
            picPos2.Visible = false;
            // 
            // picPos
            // 
            picPos.Location = new Point(98,  85);
            picPos.Name = "picPos";
            picPos.Size = new Size(94,  87);
            picPos.TabIndex = 44;
            picPos.TabStop = false;
            picPos.Visible = false;
            // 
            // btnRE
            // 
            btnRE.BackColor = Color.BlanchedAlmond;
            btnRE.BackgroundImageLayout = ImageLayout.Center;
            btnRE.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point,  0);
            btnRE.Image = Resources.payment;
            btnRE.ImageAlign = ContentAlignment.MiddleRight;
            btnRE.Location = new Point(2,  2);
            btnRE.Name = "btnRE";
            btnRE.Size = new Size(98,  82);
            btnRE.TabIndex = 0;
            btnRE.Text = "Rechnung";
            btnRE.TextAlign = ContentAlignment.MiddleLeft;
            btnRE.UseVisualStyleBackColor = false;
            btnRE.Click += btnPushButton_Click;
            // 
            // btnSplt
            // 
            btnSplt.BackColor = Color.BlanchedAlmond;
            btnSplt.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point,  0);
            btnSplt.Location = new Point(99,  2);
            btnSplt.Name = "btnSplt";
            btnSplt.Size = new Size(93,  82);
            btnSplt.TabIndex = 1;
            btnSplt.Text = "Splitten (F3)";
            btnSplt.UseVisualStyleBackColor = false;
            btnSplt.Click += btnPushButton_Click;
            // 
            // btnWB
            // 
            btnWB.BackColor = Color.BlanchedAlmond;
            btnWB.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point,  0);
            btnWB.ImageAlign = ContentAlignment.MiddleRight;
            btnWB.Location = new Point(99,  85);
            btnWB.Name = "btnWB";
            btnWB.Size = new Size(93,  43);
            btnWB.TabIndex = 2;
            btnWB.Text = "ZwischenRe Wunschbon";
            btnWB.UseVisualStyleBackColor = false;
            btnWB.Click += btnPushButton_Click;
            // 
            // btnZwBon
            // 
            btnZwBon.BackColor = Color.BlanchedAlmond;
            btnZwBon.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnZwBon.Location = new Point(2,  129);
            btnZwBon.Name = "btnZwBon";
            btnZwBon.Size = new Size(98,  43);
            btnZwBon.TabIndex = 3;
            btnZwBon.Text = "Zw-Bon";
            btnZwBon.UseVisualStyleBackColor = false;
            btnZwBon.EnabledChanged += btnZwBon_EnabledChanged;
            btnZwBon.Click += btnPushButton_Click;
            // 
            // btnSammeln
            // 
            btnSammeln.BackColor = Color.BlanchedAlmond;
            btnSammeln.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnSammeln.Location = new Point(2,  172);
            btnSammeln.Name = "btnSammeln";
            btnSammeln.Size = new Size(98,  43);
            btnSammeln.TabIndex = 4;
            btnSammeln.Text = "Sammeln";
            btnSammeln.UseVisualStyleBackColor = false;
            btnSammeln.Click += btnPushButton_Click;
            // 
            // btn3
            // 
            btn3.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn3.BackColor = Color.LightSteelBlue;
            btn3.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn3.ForeColor = SystemColors.ControlText;
            btn3.Location = new Point(339,  106);
            btn3.Name = "btn3";
            btn3.Size = new Size(70,  50);
            btn3.TabIndex = 20;
            btn3.Text = "3";
            btn3.UseVisualStyleBackColor = false;
            btn3.Click += btn0_Click;
            // 
            // btn4
            // 
            btn4.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn4.BackColor = Color.LightSteelBlue;
            btn4.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn4.ForeColor = SystemColors.ControlText;
            btn4.Location = new Point(197,  54);
            btn4.Name = "btn4";
            btn4.Size = new Size(70,  50);
            btn4.TabIndex = 15;
            btn4.Text = "4";
            btn4.UseVisualStyleBackColor = false;
            btn4.Click += btn0_Click;
            // 
            // btn2
            // 
            btn2.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn2.BackColor = Color.LightSteelBlue;
            btn2.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn2.ForeColor = SystemColors.ControlText;
            btn2.Location = new Point(268,  106);
            btn2.Name = "btn2";
            btn2.Size = new Size(70,  50);
            btn2.TabIndex = 19;
            btn2.Text = "2";
            btn2.UseVisualStyleBackColor = false;
            btn2.Click += btn0_Click;
            // 
            // btn7
            // 
            btn7.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn7.BackColor = Color.LightSteelBlue;
            btn7.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn7.ForeColor = SystemColors.ControlText;
            btn7.Location = new Point(197,  2);
            btn7.Name = "btn7";
            btn7.Size = new Size(70,  50);
            btn7.TabIndex = 12;
            btn7.Text = "7";
            btn7.UseVisualStyleBackColor = false;
            btn7.Click += btn0_Click;
            // 
            // btn1
            // 
            btn1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn1.BackColor = Color.LightSteelBlue;
            btn1.BackgroundImageLayout = ImageLayout.Stretch;
            btn1.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn1.ForeColor = SystemColors.ControlText;
            btn1.Location = new Point(197,  106);
            btn1.Name = "btn1";
            btn1.Size = new Size(70,  50);
            btn1.TabIndex = 18;
            btn1.Text = "1";
            btn1.UseVisualStyleBackColor = false;
            btn1.Click += btn0_Click;
            // 
            // btn9
            // 
            btn9.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn9.BackColor = Color.LightSteelBlue;
            btn9.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn9.ForeColor = SystemColors.ControlText;
            btn9.Location = new Point(339,  2);
            btn9.Name = "btn9";
            btn9.Size = new Size(70,  50);
            btn9.TabIndex = 14;
            btn9.Text = "9";
            btn9.UseVisualStyleBackColor = false;
            btn9.Click += btn0_Click;
            // 
            // btn5
            // 
            btn5.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn5.BackColor = Color.LightSteelBlue;
            btn5.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn5.ForeColor = SystemColors.ControlText;
            btn5.Location = new Point(268,  54);
            btn5.Name = "btn5";
            btn5.Size = new Size(70,  50);
            btn5.TabIndex = 16;
            btn5.Text = "5";
            btn5.UseVisualStyleBackColor = false;
            btn5.Click += btn0_Click;
            // 
            // btn6
            // 
            btn6.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn6.BackColor = Color.LightSteelBlue;
            btn6.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn6.ForeColor = SystemColors.ControlText;
            btn6.Location = new Point(339,  54);
            btn6.Name = "btn6";
            btn6.Size = new Size(70,  50);
            btn6.TabIndex = 17;
            btn6.Text = "6";
            btn6.UseVisualStyleBackColor = false;
            btn6.Click += btn0_Click;
            // 
            // btn8
            // 
            btn8.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn8.BackColor = Color.LightSteelBlue;
            btn8.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn8.ForeColor = SystemColors.ControlText;
            btn8.Location = new Point(268,  2);
            btn8.Name = "btn8";
            btn8.Size = new Size(70,  50);
            btn8.TabIndex = 13;
            btn8.Text = "8";
            btn8.UseVisualStyleBackColor = false;
            btn8.Click += btn0_Click;
            // 
            // btn0
            // 
            btn0.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btn0.BackColor = Color.LightSteelBlue;
            btn0.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btn0.ForeColor = SystemColors.ControlText;
            btn0.Location = new Point(268,  158);
            btn0.Name = "btn0";
            btn0.Size = new Size(70,  50);
            btn0.TabIndex = 22;
            btn0.Text = "0";
            btn0.UseVisualStyleBackColor = false;
            btn0.Click += btn0_Click;
            // 
            // btnAnzg
            // 
            btnAnzg.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnAnzg.BackColor = Color.LightSteelBlue;
            btnAnzg.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnAnzg.ForeColor = SystemColors.ControlText;
            btnAnzg.Location = new Point(339,  210);
            btnAnzg.Name = "btnAnzg";
            btnAnzg.Size = new Size(145,  50);
            btnAnzg.TabIndex = 21;
            btnAnzg.Text = "PLU";
            btnAnzg.UseVisualStyleBackColor = false;
            btnAnzg.Click += btnAnzg_Click;
            // 
            // btnCancel
            // 
            btnCancel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnCancel.BackColor = Color.LightSteelBlue;
            btnCancel.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnCancel.ForeColor = SystemColors.ControlText;
            btnCancel.Location = new Point(416,  158);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(68,  50);
            btnCancel.TabIndex = 23;
            btnCancel.Text = "C";
            btnCancel.UseVisualStyleBackColor = false;
            btnCancel.Click += btn0_Click;
            // 
            // btnProduktInfo
            // 
            btnProduktInfo.BackColor = Color.BlanchedAlmond;
            btnProduktInfo.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnProduktInfo.Location = new Point(99,  257);
            btnProduktInfo.Name = "btnProduktInfo";
            btnProduktInfo.Size = new Size(93,  40);
            btnProduktInfo.TabIndex = 24;
            btnProduktInfo.Text = "Produktinfo";
            btnProduktInfo.UseVisualStyleBackColor = false;
            btnProduktInfo.Click += btnPushButton_Click;
            // 
            // btnSto
            // 
            btnSto.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnSto.BackColor = Color.LightSteelBlue;
            btnSto.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnSto.ForeColor = SystemColors.ControlText;
            btnSto.Location = new Point(416,  2);
            btnSto.Name = "btnSto";
            btnSto.Size = new Size(68,  50);
            btnSto.TabIndex = 25;
            btnSto.Text = "Storno";
            btnSto.UseVisualStyleBackColor = false;
            btnSto.Click += btnSto_Click;
            // 
            // btnCC
            // 
            btnCC.BackColor = Color.BlanchedAlmond;
            btnCC.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnCC.Location = new Point(99,  129);
            btnCC.Name = "btnCC";
            btnCC.Size = new Size(93,  43);
            btnCC.TabIndex = 26;
            btnCC.Text = "CC";
            btnCC.UseVisualStyleBackColor = false;
            btnCC.Click += btnPushButton_Click;
            // 
            // btnBK
            // 
            btnBK.BackColor = Color.BlanchedAlmond;
            btnBK.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnBK.Location = new Point(99,  172);
            btnBK.Name = "btnBK";
            btnBK.Size = new Size(93,  43);
            btnBK.TabIndex = 27;
            btnBK.Text = "BK";
            btnBK.UseVisualStyleBackColor = false;
            btnBK.Click += btnPushButton_Click;
            // 
            // btnZwBonSB
            // 
            btnZwBonSB.BackColor = Color.BlanchedAlmond;
            btnZwBonSB.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnZwBonSB.Location = new Point(99,  296);
            btnZwBonSB.Name = "btnZwBonSB";
            btnZwBonSB.Size = new Size(93,  42);
            btnZwBonSB.TabIndex = 28;
            btnZwBonSB.Text = "Zw-Bon";
            btnZwBonSB.UseVisualStyleBackColor = false;
            btnZwBonSB.Click += btnPushButton_Click;
            // 
            // btnPGM
            // 
            btnPGM.BackColor = Color.BlanchedAlmond;
            btnPGM.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnPGM.Location = new Point(99,  214);
            btnPGM.Name = "btnPGM";
            btnPGM.Size = new Size(93,  42);
            btnPGM.TabIndex = 29;
            btnPGM.Text = "PGM";
            btnPGM.UseVisualStyleBackColor = false;
            btnPGM.Click += btnPushButton_Click;
            // 
            // btnManChip
            // 
            btnManChip.BackColor = Color.BlanchedAlmond;
            btnManChip.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnManChip.Location = new Point(2,  214);
            btnManChip.Name = "btnManChip";
            btnManChip.Size = new Size(51,  42);
            btnManChip.TabIndex = 30;
            btnManChip.Text = "Maison";
            btnManChip.UseVisualStyleBackColor = false;
            btnManChip.Click += btnPushButton_Click;
            // 
            // btnBestellvorschlag
            // 
            btnBestellvorschlag.BackColor = Color.BlanchedAlmond;
            btnBestellvorschlag.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnBestellvorschlag.Location = new Point(2,  296);
            btnBestellvorschlag.Name = "btnBestellvorschlag";
            btnBestellvorschlag.Size = new Size(98,  42);
            btnBestellvorschlag.TabIndex = 31;
            btnBestellvorschlag.Text = "Bestellvorschlag";
            btnBestellvorschlag.UseVisualStyleBackColor = false;
            btnBestellvorschlag.Click += btnPushButton_Click;
            // 
            // btnRabatt
            // 
            btnRabatt.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnRabatt.BackColor = Color.LightSteelBlue;
            btnRabatt.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnRabatt.ForeColor = SystemColors.ControlText;
            btnRabatt.Location = new Point(416,  54);
            btnRabatt.Name = "btnRabatt";
            btnRabatt.Size = new Size(68,  50);
            btnRabatt.TabIndex = 32;
            btnRabatt.Text = "Rabatt";
            btnRabatt.UseVisualStyleBackColor = false;
            btnRabatt.Click += btnRabatt_Click;
            // 
            // btnAr
            // 
            btnAr.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnAr.BackColor = Color.LightSteelBlue;
            btnAr.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnAr.ForeColor = SystemColors.ControlText;
            btnAr.Location = new Point(416,  106);
            btnAr.Name = "btnAr";
            btnAr.Size = new Size(68,  50);
            btnAr.TabIndex = 33;
            btnAr.Text = "?";
            btnAr.UseVisualStyleBackColor = false;
            btnAr.Click += btnPushButton_Click;
            // 
            // btnMwst
            // 
            btnMwst.BackColor = Color.BlanchedAlmond;
            btnMwst.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMwst.Location = new Point(2,  257);
            btnMwst.Name = "btnMwst";
            btnMwst.Size = new Size(51,  40);
            btnMwst.TabIndex = 34;
            btnMwst.Text = "Mwst";
            btnMwst.UseVisualStyleBackColor = false;
            btnMwst.Click += btnPushButton_Click;
            // 
            // btnKomma
            // 
            btnKomma.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnKomma.BackColor = Color.LightSteelBlue;
            btnKomma.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnKomma.ForeColor = SystemColors.ControlText;
            btnKomma.Location = new Point(339,  158);
            btnKomma.Name = "btnKomma";
            btnKomma.Size = new Size(70,  50);
            btnKomma.TabIndex = 35;
            btnKomma.Text = ",";
            btnKomma.UseVisualStyleBackColor = false;
            btnKomma.Click += btn0_Click;
            // 
            // lblGastKurz
            // 
            lblGastKurz.AutoSize = true;
            lblGastKurz.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblGastKurz.Location = new Point(198,  282);
            lblGastKurz.Name = "lblGastKurz";
            lblGastKurz.Size = new Size(54,  15);
            lblGastKurz.TabIndex = 36;
            lblGastKurz.Text = "GaKurz";
            // 
            // lblGastname
            // 
            lblGastname.AutoSize = true;
            lblGastname.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblGastname.Location = new Point(198,  302);
            lblGastname.Name = "lblGastname";
            lblGastname.Size = new Size(61,  15);
            lblGastname.TabIndex = 37;
            lblGastname.Text = "Ganame";
            // 
            // lblBediener
            // 
            lblBediener.AutoSize = true;
            lblBediener.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblBediener.Location = new Point(3,  345);
            lblBediener.Name = "lblBediener";
            lblBediener.Size = new Size(65,  15);
            lblBediener.TabIndex = 38;
            lblBediener.Text = "Bediener";
            // 
            // btnPlusMinus
            // 
            btnPlusMinus.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnPlusMinus.BackColor = Color.LightSteelBlue;
            btnPlusMinus.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnPlusMinus.ForeColor = SystemColors.ControlText;
            btnPlusMinus.Location = new Point(197,  158);
            btnPlusMinus.Name = "btnPlusMinus";
            btnPlusMinus.Size = new Size(70,  50);
            btnPlusMinus.TabIndex = 39;
            btnPlusMinus.Text = "+/-";
            btnPlusMinus.UseVisualStyleBackColor = false;
            btnPlusMinus.Click += btnPlusMinus_Click;
            // 
            // btnZwReSB
            // 
            btnZwReSB.BackColor = Color.BlanchedAlmond;
            btnZwReSB.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnZwReSB.Location = new Point(52,  214);
            btnZwReSB.Name = "btnZwReSB";
            btnZwReSB.Size = new Size(48,  42);
            btnZwReSB.TabIndex = 40;
            btnZwReSB.Text = "Zw-Re";
            btnZwReSB.UseVisualStyleBackColor = false;
            btnZwReSB.Click += btnPushButton_Click;
            // 
            // lblChip
            // 
            lblChip.AutoSize = true;
            lblChip.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblChip.Location = new Point(198,  263);
            lblChip.Name = "lblChip";
            lblChip.Size = new Size(34,  15);
            lblChip.TabIndex = 41;
            lblChip.Text = "chip";
            // 
            // btnMBDisp
            // 
            btnMBDisp.BackColor = Color.BlanchedAlmond;
            btnMBDisp.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point,  0);
            btnMBDisp.Location = new Point(52,  257);
            btnMBDisp.Name = "btnMBDisp";
            btnMBDisp.Size = new Size(48,  40);
            btnMBDisp.TabIndex = 42;
            btnMBDisp.Text = "MB";
            btnMBDisp.UseVisualStyleBackColor = false;
            btnMBDisp.Click += btnPushButton_Click;
            // 
            // btnAltTab
            // 
            btnAltTab.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnAltTab.BackColor = Color.LightSteelBlue;
            btnAltTab.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnAltTab.ForeColor = SystemColors.ControlText;
            btnAltTab.Location = new Point(416,  314);
            btnAltTab.Name = "btnAltTab";
            btnAltTab.Size = new Size(68,  50);
            btnAltTab.TabIndex = 43;
            btnAltTab.Text = "Alt-T";
            btnAltTab.UseVisualStyleBackColor = false;
            btnAltTab.Visible = false;
            btnAltTab.Click += btnAltTab_Click;
            // 
            // lblGastKurz2
            // 
            lblGastKurz2.AutoSize = true;
            lblGastKurz2.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblGastKurz2.Location = new Point(198,  324);
            lblGastKurz2.Name = "lblGastKurz2";
            lblGastKurz2.Size = new Size(54,  15);
            lblGastKurz2.TabIndex = 46;
            lblGastKurz2.Text = "GaKurz";
            // 
            // lblGastname2
            // 
            lblGastname2.AutoSize = true;
            lblGastname2.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblGastname2.Location = new Point(198,  346);
            lblGastname2.Name = "lblGastname2";
            lblGastname2.Size = new Size(54,  15);
            lblGastname2.TabIndex = 47;
            lblGastname2.Text = "GaKurz";
            // 
            // btnTi2
            // 
            btnTi2.BackColor = Color.LightSteelBlue;
            btnTi2.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnTi2.ForeColor = SystemColors.ControlText;
            btnTi2.Location = new Point(196,  210);
            btnTi2.Name = "btnTi2";
            btnTi2.Size = new Size(70,  50);
            btnTi2.TabIndex = 48;
            btnTi2.Text = "Tisch";
            btnTi2.UseVisualStyleBackColor = false;
            btnTi2.Click += btnTi_Click;
            // 
            // lblPreisEbene
            // 
            lblPreisEbene.AutoSize = true;
            lblPreisEbene.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point,  0);
            lblPreisEbene.ForeColor = Color.Red;
            lblPreisEbene.Location = new Point(119,  343);
            lblPreisEbene.Name = "lblPreisEbene";
            lblPreisEbene.Size = new Size(28,  16);
            lblPreisEbene.TabIndex = 49;
            lblPreisEbene.Text = "PE";
            // 
            // btnGang
            // 
            btnGang.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnGang.BackColor = Color.LightSteelBlue;
            btnGang.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnGang.ForeColor = SystemColors.ControlText;
            btnGang.Location = new Point(416,  263);
            btnGang.Name = "btnGang";
            btnGang.Size = new Size(68,  50);
            btnGang.TabIndex = 50;
            btnGang.Text = "Gang";
            btnGang.UseVisualStyleBackColor = false;
            btnGang.Visible = false;
            btnGang.Click += btnGang_Click;
            // 
            // pnFunktionen
            // 
            pnFunktionen.BackColor = Color.FromArgb( 231,  235,  239);
            pnFunktionen.Controls.Add(picWB);
            pnFunktionen.Controls.Add(btnBarNormal);
            pnFunktionen.Controls.Add(btnMalX);
            pnFunktionen.Controls.Add(btnGang);
            pnFunktionen.Controls.Add(lblPreisEbene);
            pnFunktionen.Controls.Add(btnTi2);
            pnFunktionen.Controls.Add(lblGastname2);
            pnFunktionen.Controls.Add(lblGastKurz2);
            pnFunktionen.Controls.Add(btnAltTab);
            pnFunktionen.Controls.Add(btnMBDisp);
            pnFunktionen.Controls.Add(lblChip);
            pnFunktionen.Controls.Add(btnZwReSB);
            pnFunktionen.Controls.Add(btnPlusMinus);
            pnFunktionen.Controls.Add(lblBediener);
            pnFunktionen.Controls.Add(lblGastname);
            pnFunktionen.Controls.Add(lblGastKurz);
            pnFunktionen.Controls.Add(btnKomma);
            pnFunktionen.Controls.Add(btnMwst);
            pnFunktionen.Controls.Add(btnAr);
            pnFunktionen.Controls.Add(btnRabatt);
            pnFunktionen.Controls.Add(btnBestellvorschlag);
            pnFunktionen.Controls.Add(btnManChip);
            pnFunktionen.Controls.Add(btnPGM);
            pnFunktionen.Controls.Add(btnZwBonSB);
            pnFunktionen.Controls.Add(btnBK);
            pnFunktionen.Controls.Add(btnCC);
            pnFunktionen.Controls.Add(btnSto);
            pnFunktionen.Controls.Add(btnProduktInfo);
            pnFunktionen.Controls.Add(btnCancel);
            pnFunktionen.Controls.Add(btnAnzg);
            pnFunktionen.Controls.Add(btn0);
            pnFunktionen.Controls.Add(btn8);
            pnFunktionen.Controls.Add(btn6);
            pnFunktionen.Controls.Add(btn5);
            pnFunktionen.Controls.Add(btn9);
            pnFunktionen.Controls.Add(btn1);
            pnFunktionen.Controls.Add(btn7);
            pnFunktionen.Controls.Add(btn2);
            pnFunktionen.Controls.Add(btn4);
            pnFunktionen.Controls.Add(btn3);
            pnFunktionen.Controls.Add(btnSammeln);
            pnFunktionen.Controls.Add(btnZwBon);
            pnFunktionen.Controls.Add(btnWB);
            pnFunktionen.Controls.Add(btnSplt);
            pnFunktionen.Controls.Add(btnRE);
            pnFunktionen.Controls.Add(picPos);
            pnFunktionen.Controls.Add(picPos2);
            pnFunktionen.Location = new Point(2,  394);
            pnFunktionen.Name = "pnFunktionen";
            pnFunktionen.Size = new Size(488,  370);
            pnFunktionen.TabIndex = 3;
            // 
            // picWB
            // 
            picWB.Location = new Point(2,  85);
            picWB.Name = "picWB";
            picWB.Size = new Size(96,  43);
            picWB.TabIndex = 53;
            picWB.TabStop = false;
            picWB.Visible = false;
            // 
            // btnBarNormal
            // 
            btnBarNormal.BackColor = Color.BlanchedAlmond;
            btnBarNormal.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point,  0);
            btnBarNormal.ImageAlign = ContentAlignment.MiddleRight;
            btnBarNormal.Location = new Point(1,  85);
            btnBarNormal.Name = "btnBarNormal";
            btnBarNormal.Size = new Size(98,  43);
            btnBarNormal.TabIndex = 52;
            btnBarNormal.Text = "Bar";
            btnBarNormal.UseVisualStyleBackColor = false;
            btnBarNormal.Click += btnPushButton_Click;
            // 
            // btnMalX
            // 
            btnMalX.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            btnMalX.BackColor = Color.LightSteelBlue;
            btnMalX.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point,  0);
            btnMalX.ForeColor = SystemColors.ControlText;
            btnMalX.Location = new Point(269,  210);
            btnMalX.Name = "btnMalX";
            btnMalX.Size = new Size(68,  50);
            btnMalX.TabIndex = 51;
            btnMalX.Text = "X";
            btnMalX.UseVisualStyleBackColor = false;
            btnMalX.Click += btn0_Click;
            // 
            // DboxBonieren
            // 
            AcceptButton = btnAnzg;
            AutoScaleDimensions = new SizeF(6F,  13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.LightGray;
            ClientSize = new Size(1024,  768);
            ControlBox = false;
            Controls.Add(pnSparten);
            Controls.Add(pnAddArtikel);
            Controls.Add(pnInfo);
            Controls.Add(pnMBDisp);
            Controls.Add(pnAnzeige);
            Controls.Add(pnArtikel);
            Controls.Add(pnView);
            Controls.Add(pnFunktionen);
            Controls.Add(pnEdit);
            FormBorderStyle = FormBorderStyle.None;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "DboxBonieren";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            Tag = "close";
            Activated += DboxBonieren_Activated;
            Deactivate += DboxBonieren_Deactivate;
            FormClosing += DboxBonieren_FormClosing;
            FormClosed += DboxBonieren_FormClosed;
            Load += DboxBonieren_Load;
            Shown += DboxBonieren_Shown;
            ResizeEnd += DboxBonieren_ResizeEnd;
            pnAnzeige.ResumeLayout(false);
            pnAnzeige.PerformLayout();
            pnView.ResumeLayout(false);
            pnEdit.ResumeLayout(false);
            pnEdit.PerformLayout();
            pnSparten.ResumeLayout(false);
            pnBeilKarte.ResumeLayout(false);
            pnInfo.ResumeLayout(false);
            pnInfo.PerformLayout();
            pnMBDisp.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)slResizer1).EndInit();
            pnAddArtikel.ResumeLayout(false);
            pnArSelect2.ResumeLayout(false);
            pnArSelect2.PerformLayout();
            panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dvArtikel).EndInit();
            ((System.ComponentModel.ISupportInitialize)picPos2).EndInit();
            ((System.ComponentModel.ISupportInitialize)picPos).EndInit();
            pnFunktionen.ResumeLayout(false);
            pnFunktionen.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)picWB).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
