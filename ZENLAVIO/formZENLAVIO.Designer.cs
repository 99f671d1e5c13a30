using System.Windows.Forms;

namespace ZENLAVIO
{
    partial class formZENLAVIO
    {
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
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem7 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem8 = new Infragistics.Win.ValueListItem();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.dateiToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.filtereinstellungenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.standardeinstellungenLadenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.infoEingabeformatToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ultraToolTipManager1 = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            this.upccKarten = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccArtikel = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccKartei = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccWS = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccIK = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccChip = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccKompArt = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccKompWG = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccLager = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccTischGr = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccMotive = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccZA = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccRgArten = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.uGroupBoxAuswahl1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.uGroupBoxAuswahl2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.uGroupBoxAuswahl3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.uGroupBoxAuswahl4 = new Infragistics.Win.Misc.UltraGroupBox();
            this.uGroupBoxAuswahl5 = new Infragistics.Win.Misc.UltraGroupBox();
            this.uGroupBoxAusgabe = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumVon = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ultraLabel9 = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumBis = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.udtZeitVon = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ultraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.udtZeitBis = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ucbUhrzeitAnfangEndeDatum = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.uceWochentag = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.tbBediener = new System.Windows.Forms.TextBox();
            this.uceBediener = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel11 = new Infragistics.Win.Misc.UltraLabel();
            this.tbCommis = new System.Windows.Forms.TextBox();
            this.ucbUebung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.tbArtikel = new System.Windows.Forms.TextBox();
            this.uDropDownBtnArtikel = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.tbArtikelKZ = new System.Windows.Forms.TextBox();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.tbWgHaupt = new System.Windows.Forms.TextBox();
            this.uceWgHaupt = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.tbWG = new System.Windows.Forms.TextBox();
            this.uceWG = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.tbEAN = new System.Windows.Forms.TextBox();
            this.ulblTisch = new Infragistics.Win.Misc.UltraLabel();
            this.tbTisch = new System.Windows.Forms.TextBox();
            this.uDropDownBtnKartei = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ulblTischGruppen = new Infragistics.Win.Misc.UltraLabel();
            this.tbTischgruppen = new System.Windows.Forms.TextBox();
            this.uDropDownBtnTischGr = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ulblBonRgNr = new Infragistics.Win.Misc.UltraLabel();
            this.tbBonRgNr = new System.Windows.Forms.TextBox();
            this.ultraLabel17 = new Infragistics.Win.Misc.UltraLabel();
            this.tbKasse = new System.Windows.Forms.TextBox();
            this.uDropDownBtnWS = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.tbBetrieb = new System.Windows.Forms.TextBox();
            this.uceBetriebe = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDropDownBtnKarten = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ucbKarten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ulblLagerVon = new Infragistics.Win.Misc.UltraLabel();
            this.uceLagerVon = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ulblLagerAuf = new Infragistics.Win.Misc.UltraLabel();
            this.uceLagerAuf = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uDropDownBtnIK = new Infragistics.Win.Misc.UltraDropDownButton();
            this.uDropDownBtnMotive = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.tbPreis = new System.Windows.Forms.TextBox();
            this.ultraLabel19 = new Infragistics.Win.Misc.UltraLabel();
            this.tbPreisebene = new System.Windows.Forms.TextBox();
            this.ultraLabel20 = new Infragistics.Win.Misc.UltraLabel();
            this.tbKartei = new System.Windows.Forms.TextBox();
            this.uDropDownBtnKartei2 = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel21 = new Infragistics.Win.Misc.UltraLabel();
            this.tbZimmer = new System.Windows.Forms.TextBox();
            this.ulblGastNr = new Infragistics.Win.Misc.UltraLabel();
            this.tbGastnummer = new System.Windows.Forms.TextBox();
            this.ucbStundenintervall = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.xtbStunden = new XTextBox.XTextBox();
            this.ucbOffline = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rb2AlleBons = new System.Windows.Forms.RadioButton();
            this.rb2Minusbons = new System.Windows.Forms.RadioButton();
            this.rb2Stornos = new System.Windows.Forms.RadioButton();
            this.ucb2Stornogrund = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rb2Preisaenderungen = new System.Windows.Forms.RadioButton();
            this.rb2Zimmer = new System.Windows.Forms.RadioButton();
            this.rb2Sammeltisch = new System.Windows.Forms.RadioButton();
            this.rb2Lager = new System.Windows.Forms.RadioButton();
            this.uDropDownBtnLager = new Infragistics.Win.Misc.UltraDropDownButton();
            this.rb2Abverkauf = new System.Windows.Forms.RadioButton();
            this.rb2Rg = new System.Windows.Forms.RadioButton();
            this.ucb2Rg_Positionen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb2Rg_Namen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb2PLZ_gruppSummen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rb2RgPos = new System.Windows.Forms.RadioButton();
            this.uDropDownBtnRgArten = new Infragistics.Win.Misc.UltraDropDownButton();
            this.uDropDownBtnZA = new Infragistics.Win.Misc.UltraDropDownButton();
            this.rb2Chipdetails = new System.Windows.Forms.RadioButton();
            this.rb2Chipgruppen = new System.Windows.Forms.RadioButton();
            this.uDropDownBtnChip = new Infragistics.Win.Misc.UltraDropDownButton();
            this.rb2BMF = new System.Windows.Forms.RadioButton();
            this.btnBMF_Explorer = new System.Windows.Forms.Button();
            this.lblBMF_Journal = new System.Windows.Forms.Label();
            this.rb2CC_Kiew = new System.Windows.Forms.RadioButton();
            this.rb2Gaeste = new System.Windows.Forms.RadioButton();
            this.ulblKorr = new Infragistics.Win.Misc.UltraLabel();
            this.ucb3Kassenbon = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb3Kredit = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb3Debit = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb3Schankbediener = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4AlleKeine = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4BS = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4PE = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4EV = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4KU = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4AI = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4VW = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4BR = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4SC = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4FA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4UmsNeutral = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4NurUmsNeutral = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb4NurPauschal = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rb5chron = new System.Windows.Forms.RadioButton();
            this.rb5kompArtikel = new System.Windows.Forms.RadioButton();
            this.uDropDownBtn5kompArt = new Infragistics.Win.Misc.UltraDropDownButton();
            this.rb5kompWG = new System.Windows.Forms.RadioButton();
            this.ucb5kompWGgrupp = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.rb5NurSummen = new System.Windows.Forms.RadioButton();
            this.uDropDownBtn5kompWG_NurSummen = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ucb5GrafBeil = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucb5Diagramm = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnGruppierung = new System.Windows.Forms.Button();
            this.ultraLabel24 = new Infragistics.Win.Misc.UltraLabel();
            this.tbTitel = new System.Windows.Forms.TextBox();
            this.lblAusgabe = new System.Windows.Forms.Label();
            this.rbAusgabeBildschirm = new System.Windows.Forms.RadioButton();
            this.rbAusgabeDrucker = new System.Windows.Forms.RadioButton();
            this.ulblKassendatum = new Infragistics.Win.Misc.UltraLabel();
            this.btnAusgabe = new System.Windows.Forms.Button();
            this.btnSchliessen = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbUhrzeitAnfangEndeDatum)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWochentag)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBediener)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbUebung)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWgHaupt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWG)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBetriebe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbKarten)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerVon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerAuf)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbStundenintervall)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbOffline)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2Stornogrund)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2Rg_Positionen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2Rg_Namen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2PLZ_gruppSummen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Kassenbon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Kredit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Debit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Schankbediener)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4AlleKeine)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4BS)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4PE)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4EV)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4KU)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4AI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4VW)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4BR)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4SC)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4FA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4UmsNeutral)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4NurUmsNeutral)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4NurPauschal)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb5kompWGgrupp)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb5GrafBeil)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb5Diagramm)).BeginInit();
            this.menuStrip1.SuspendLayout();
            this.uGroupBoxAuswahl1.SuspendLayout();
            this.uGroupBoxAuswahl2.SuspendLayout();
            this.uGroupBoxAuswahl3.SuspendLayout();
            this.uGroupBoxAuswahl4.SuspendLayout();
            this.uGroupBoxAuswahl5.SuspendLayout();
            this.uGroupBoxAusgabe.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.dateiToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(1250, 24);
            this.menuStrip1.TabIndex = 0;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // dateiToolStripMenuItem
            // 
            this.dateiToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.filtereinstellungenToolStripMenuItem,
            this.standardeinstellungenLadenToolStripMenuItem,
            this.infoEingabeformatToolStripMenuItem});
            this.dateiToolStripMenuItem.Name = "dateiToolStripMenuItem";
            this.dateiToolStripMenuItem.Text = "Datei";
            // 
            // filtereinstellungenToolStripMenuItem
            // 
            this.filtereinstellungenToolStripMenuItem.Name = "filtereinstellungenToolStripMenuItem";
            this.filtereinstellungenToolStripMenuItem.Text = "Filtereinstellungen ...";
            this.filtereinstellungenToolStripMenuItem.Click += new System.EventHandler(this.filtereinstellungenToolStripMenuItem_Click);
            // 
            // standardeinstellungenLadenToolStripMenuItem
            // 
            this.standardeinstellungenLadenToolStripMenuItem.Name = "standardeinstellungenLadenToolStripMenuItem";
            this.standardeinstellungenLadenToolStripMenuItem.Text = "Standardeinstellungen laden";
            this.standardeinstellungenLadenToolStripMenuItem.Click += new System.EventHandler(this.standardeinstellungenLadenToolStripMenuItem_Click);
            // 
            // infoEingabeformatToolStripMenuItem
            // 
            this.infoEingabeformatToolStripMenuItem.Name = "infoEingabeformatToolStripMenuItem";
            this.infoEingabeformatToolStripMenuItem.Text = "Info Eingabeformat";
            this.infoEingabeformatToolStripMenuItem.Click += new System.EventHandler(this.infoEingabeformatToolStripMenuItem_Click);
            // 
            // uGroupBoxAuswahl1
            // 
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel3);
            this.uGroupBoxAuswahl1.Controls.Add(this.udtDatumVon);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel9);
            this.uGroupBoxAuswahl1.Controls.Add(this.udtDatumBis);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel1);
            this.uGroupBoxAuswahl1.Controls.Add(this.udtZeitVon);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel10);
            this.uGroupBoxAuswahl1.Controls.Add(this.udtZeitBis);
            this.uGroupBoxAuswahl1.Controls.Add(this.ucbUhrzeitAnfangEndeDatum);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel2);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceWochentag);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel5);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbBediener);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceBediener);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel11);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbCommis);
            this.uGroupBoxAuswahl1.Controls.Add(this.ucbUebung);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel4);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbArtikel);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnArtikel);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel15);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbArtikelKZ);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel8);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbWgHaupt);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceWgHaupt);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel6);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbWG);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceWG);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel16);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbEAN);
            this.uGroupBoxAuswahl1.Controls.Add(this.ulblTisch);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbTisch);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnKartei);
            this.uGroupBoxAuswahl1.Controls.Add(this.ulblTischGruppen);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbTischgruppen);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnTischGr);
            this.uGroupBoxAuswahl1.Controls.Add(this.ulblBonRgNr);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbBonRgNr);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel17);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbKasse);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnWS);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel7);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbBetrieb);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceBetriebe);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnKarten);
            this.uGroupBoxAuswahl1.Controls.Add(this.ucbKarten);
            this.uGroupBoxAuswahl1.Controls.Add(this.ulblLagerVon);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceLagerVon);
            this.uGroupBoxAuswahl1.Controls.Add(this.ulblLagerAuf);
            this.uGroupBoxAuswahl1.Controls.Add(this.uceLagerAuf);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnIK);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnMotive);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel18);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbPreis);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel19);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbPreisebene);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel20);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbKartei);
            this.uGroupBoxAuswahl1.Controls.Add(this.uDropDownBtnKartei2);
            this.uGroupBoxAuswahl1.Controls.Add(this.ultraLabel21);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbZimmer);
            this.uGroupBoxAuswahl1.Controls.Add(this.ulblGastNr);
            this.uGroupBoxAuswahl1.Controls.Add(this.tbGastnummer);
            this.uGroupBoxAuswahl1.Controls.Add(this.ucbStundenintervall);
            this.uGroupBoxAuswahl1.Controls.Add(this.xtbStunden);
            this.uGroupBoxAuswahl1.Controls.Add(this.ucbOffline);
            this.uGroupBoxAuswahl1.Location = new System.Drawing.Point(10, 30);
            this.uGroupBoxAuswahl1.Name = "uGroupBoxAuswahl1";
            this.uGroupBoxAuswahl1.Size = new System.Drawing.Size(480, 655);
            this.uGroupBoxAuswahl1.TabIndex = 0;
            this.uGroupBoxAuswahl1.Text = "Auswahl";
            // 
            // uGroupBoxAuswahl2
            // 
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2AlleBons);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Minusbons);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Stornos);
            this.uGroupBoxAuswahl2.Controls.Add(this.ucb2Stornogrund);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Preisaenderungen);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Zimmer);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Sammeltisch);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Lager);
            this.uGroupBoxAuswahl2.Controls.Add(this.uDropDownBtnLager);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Abverkauf);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Rg);
            this.uGroupBoxAuswahl2.Controls.Add(this.ucb2Rg_Positionen);
            this.uGroupBoxAuswahl2.Controls.Add(this.ucb2Rg_Namen);
            this.uGroupBoxAuswahl2.Controls.Add(this.ucb2PLZ_gruppSummen);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2RgPos);
            this.uGroupBoxAuswahl2.Controls.Add(this.uDropDownBtnRgArten);
            this.uGroupBoxAuswahl2.Controls.Add(this.uDropDownBtnZA);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Chipdetails);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Chipgruppen);
            this.uGroupBoxAuswahl2.Controls.Add(this.uDropDownBtnChip);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2BMF);
            this.uGroupBoxAuswahl2.Controls.Add(this.btnBMF_Explorer);
            this.uGroupBoxAuswahl2.Controls.Add(this.lblBMF_Journal);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2CC_Kiew);
            this.uGroupBoxAuswahl2.Controls.Add(this.rb2Gaeste);
            this.uGroupBoxAuswahl2.Controls.Add(this.ulblKorr);
            this.uGroupBoxAuswahl2.Location = new System.Drawing.Point(500, 30);
            this.uGroupBoxAuswahl2.Name = "uGroupBoxAuswahl2";
            this.uGroupBoxAuswahl2.Size = new System.Drawing.Size(240, 655);
            this.uGroupBoxAuswahl2.TabIndex = 1;
            this.uGroupBoxAuswahl2.Text = "Protokollart";
            // 
            // uGroupBoxAuswahl3
            // 
            this.uGroupBoxAuswahl3.Controls.Add(this.ucb3Kassenbon);
            this.uGroupBoxAuswahl3.Controls.Add(this.ucb3Kredit);
            this.uGroupBoxAuswahl3.Controls.Add(this.ucb3Debit);
            this.uGroupBoxAuswahl3.Controls.Add(this.ucb3Schankbediener);
            this.uGroupBoxAuswahl3.Location = new System.Drawing.Point(750, 30);
            this.uGroupBoxAuswahl3.Name = "uGroupBoxAuswahl3";
            this.uGroupBoxAuswahl3.Size = new System.Drawing.Size(240, 120);
            this.uGroupBoxAuswahl3.TabIndex = 2;
            this.uGroupBoxAuswahl3.Text = "Bons";
            // 
            // uGroupBoxAuswahl4
            // 
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4AlleKeine);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4BS);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4PE);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4EV);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4KU);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4AI);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4VW);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4BR);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4SC);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4FA);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4UmsNeutral);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4NurUmsNeutral);
            this.uGroupBoxAuswahl4.Controls.Add(this.ucb4NurPauschal);
            this.uGroupBoxAuswahl4.Location = new System.Drawing.Point(750, 155);
            this.uGroupBoxAuswahl4.Name = "uGroupBoxAuswahl4";
            this.uGroupBoxAuswahl4.Size = new System.Drawing.Size(240, 320);
            this.uGroupBoxAuswahl4.TabIndex = 3;
            this.uGroupBoxAuswahl4.Text = "Zeilenarten";
            // 
            // uGroupBoxAuswahl5
            // 
            this.uGroupBoxAuswahl5.Controls.Add(this.rb5chron);
            this.uGroupBoxAuswahl5.Controls.Add(this.rb5kompArtikel);
            this.uGroupBoxAuswahl5.Controls.Add(this.uDropDownBtn5kompArt);
            this.uGroupBoxAuswahl5.Controls.Add(this.rb5kompWG);
            this.uGroupBoxAuswahl5.Controls.Add(this.ucb5kompWGgrupp);
            this.uGroupBoxAuswahl5.Controls.Add(this.rb5NurSummen);
            this.uGroupBoxAuswahl5.Controls.Add(this.uDropDownBtn5kompWG_NurSummen);
            this.uGroupBoxAuswahl5.Controls.Add(this.ucb5GrafBeil);
            this.uGroupBoxAuswahl5.Controls.Add(this.ucb5Diagramm);
            this.uGroupBoxAuswahl5.Controls.Add(this.btnGruppierung);
            this.uGroupBoxAuswahl5.Controls.Add(this.ultraLabel24);
            this.uGroupBoxAuswahl5.Controls.Add(this.tbTitel);
            this.uGroupBoxAuswahl5.Location = new System.Drawing.Point(1000, 30);
            this.uGroupBoxAuswahl5.Name = "uGroupBoxAuswahl5";
            this.uGroupBoxAuswahl5.Size = new System.Drawing.Size(240, 300);
            this.uGroupBoxAuswahl5.TabIndex = 4;
            this.uGroupBoxAuswahl5.Text = "Ausgabeart";
            // 
            // uGroupBoxAusgabe
            // 
            this.uGroupBoxAusgabe.Controls.Add(this.lblAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeBildschirm);
            this.uGroupBoxAusgabe.Controls.Add(this.rbAusgabeDrucker);
            this.uGroupBoxAusgabe.Controls.Add(this.ulblKassendatum);
            this.uGroupBoxAusgabe.Controls.Add(this.btnAusgabe);
            this.uGroupBoxAusgabe.Controls.Add(this.btnSchliessen);
            this.uGroupBoxAusgabe.Location = new System.Drawing.Point(1000, 335);
            this.uGroupBoxAusgabe.Name = "uGroupBoxAusgabe";
            this.uGroupBoxAusgabe.Size = new System.Drawing.Size(240, 170);
            this.uGroupBoxAusgabe.TabIndex = 5;
            this.uGroupBoxAusgabe.Text = "Ausgabe";
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(10, 25);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel3.TabIndex = 0;
            this.ultraLabel3.Text = "Datum von";
            // 
            // udtDatumVon
            // 
            this.udtDatumVon.Location = new System.Drawing.Point(120, 22);
            this.udtDatumVon.Name = "udtDatumVon";
            this.udtDatumVon.Size = new System.Drawing.Size(150, 21);
            this.udtDatumVon.TabIndex = 1;
            // 
            // ultraLabel9
            // 
            this.ultraLabel9.Location = new System.Drawing.Point(280, 25);
            this.ultraLabel9.Name = "ultraLabel9";
            this.ultraLabel9.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel9.TabIndex = 2;
            this.ultraLabel9.Text = "bis";
            // 
            // udtDatumBis
            // 
            this.udtDatumBis.Location = new System.Drawing.Point(315, 22);
            this.udtDatumBis.Name = "udtDatumBis";
            this.udtDatumBis.Size = new System.Drawing.Size(150, 21);
            this.udtDatumBis.TabIndex = 3;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(10, 52);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel1.TabIndex = 4;
            this.ultraLabel1.Text = "Uhrzeit von";
            // 
            // udtZeitVon
            // 
            this.udtZeitVon.Location = new System.Drawing.Point(120, 49);
            this.udtZeitVon.Name = "udtZeitVon";
            this.udtZeitVon.Size = new System.Drawing.Size(150, 21);
            this.udtZeitVon.TabIndex = 5;
            this.udtZeitVon.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.udtZeitVon.CustomFormat = "HH:mm";
            this.udtZeitVon.ShowUpDown = true;
            this.udtZeitVon.Enter += new System.EventHandler(this.udtZeitVon_Enter);
            // 
            // ultraLabel10
            // 
            this.ultraLabel10.Location = new System.Drawing.Point(280, 52);
            this.ultraLabel10.Name = "ultraLabel10";
            this.ultraLabel10.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel10.TabIndex = 6;
            this.ultraLabel10.Text = "bis";
            // 
            // udtZeitBis
            // 
            this.udtZeitBis.Location = new System.Drawing.Point(315, 49);
            this.udtZeitBis.Name = "udtZeitBis";
            this.udtZeitBis.Size = new System.Drawing.Size(150, 21);
            this.udtZeitBis.TabIndex = 7;
            this.udtZeitBis.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.udtZeitBis.CustomFormat = "HH:mm";
            this.udtZeitBis.ShowUpDown = true;
            this.udtZeitBis.Enter += new System.EventHandler(this.udtZeitBis_Enter);
            // 
            // ucbUhrzeitAnfangEndeDatum
            // 
            this.ucbUhrzeitAnfangEndeDatum.Location = new System.Drawing.Point(120, 76);
            this.ucbUhrzeitAnfangEndeDatum.Name = "ucbUhrzeitAnfangEndeDatum";
            this.ucbUhrzeitAnfangEndeDatum.Size = new System.Drawing.Size(345, 21);
            this.ucbUhrzeitAnfangEndeDatum.TabIndex = 8;
            this.ucbUhrzeitAnfangEndeDatum.Text = "Uhrzeit nur für Anfangs- und Enddatum";
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(10, 106);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel2.TabIndex = 9;
            this.ultraLabel2.Text = "Wochentag";
            // 
            // uceWochentag
            // 
            this.uceWochentag.Location = new System.Drawing.Point(120, 103);
            this.uceWochentag.Name = "uceWochentag";
            this.uceWochentag.Size = new System.Drawing.Size(150, 21);
            this.uceWochentag.TabIndex = 10;
            this.uceWochentag.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Location = new System.Drawing.Point(10, 133);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel5.TabIndex = 11;
            this.ultraLabel5.Text = "Bediener";
            // 
            // tbBediener
            // 
            this.tbBediener.Location = new System.Drawing.Point(120, 130);
            this.tbBediener.Name = "tbBediener";
            this.tbBediener.Size = new System.Drawing.Size(150, 21);
            this.tbBediener.TabIndex = 12;
            // 
            // uceBediener
            // 
            this.uceBediener.Location = new System.Drawing.Point(280, 130);
            this.uceBediener.Name = "uceBediener";
            this.uceBediener.Size = new System.Drawing.Size(185, 21);
            this.uceBediener.TabIndex = 13;
            // 
            // ultraLabel11
            // 
            this.ultraLabel11.Location = new System.Drawing.Point(10, 160);
            this.ultraLabel11.Name = "ultraLabel11";
            this.ultraLabel11.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel11.TabIndex = 14;
            this.ultraLabel11.Text = "Commis";
            // 
            // tbCommis
            // 
            this.tbCommis.Location = new System.Drawing.Point(120, 157);
            this.tbCommis.Name = "tbCommis";
            this.tbCommis.Size = new System.Drawing.Size(150, 21);
            this.tbCommis.TabIndex = 15;
            // 
            // ucbUebung
            // 
            this.ucbUebung.Location = new System.Drawing.Point(280, 157);
            this.ucbUebung.Name = "ucbUebung";
            this.ucbUebung.Size = new System.Drawing.Size(185, 21);
            this.ucbUebung.TabIndex = 16;
            this.ucbUebung.Text = "inkl. Übungsbuchungen";
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(10, 187);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel4.TabIndex = 17;
            this.ultraLabel4.Text = "Artikel";
            // 
            // tbArtikel
            // 
            this.tbArtikel.Location = new System.Drawing.Point(120, 184);
            this.tbArtikel.Name = "tbArtikel";
            this.tbArtikel.Size = new System.Drawing.Size(150, 21);
            this.tbArtikel.TabIndex = 18;
            // 
            // uDropDownBtnArtikel
            // 
            this.uDropDownBtnArtikel.Location = new System.Drawing.Point(280, 184);
            this.uDropDownBtnArtikel.Name = "uDropDownBtnArtikel";
            this.uDropDownBtnArtikel.Size = new System.Drawing.Size(185, 21);
            this.uDropDownBtnArtikel.TabIndex = 19;
            this.uDropDownBtnArtikel.Text = "Artikel";
            // 
            // ultraLabel15
            // 
            this.ultraLabel15.Location = new System.Drawing.Point(10, 214);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel15.TabIndex = 20;
            this.ultraLabel15.Text = "Artikel-KZ";
            // 
            // tbArtikelKZ
            // 
            this.tbArtikelKZ.Location = new System.Drawing.Point(120, 211);
            this.tbArtikelKZ.Name = "tbArtikelKZ";
            this.tbArtikelKZ.Size = new System.Drawing.Size(150, 21);
            this.tbArtikelKZ.TabIndex = 21;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Location = new System.Drawing.Point(10, 241);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel8.TabIndex = 22;
            this.ultraLabel8.Text = "Hauptgruppe";
            // 
            // tbWgHaupt
            // 
            this.tbWgHaupt.Location = new System.Drawing.Point(120, 238);
            this.tbWgHaupt.Name = "tbWgHaupt";
            this.tbWgHaupt.Size = new System.Drawing.Size(150, 21);
            this.tbWgHaupt.TabIndex = 23;
            // 
            // uceWgHaupt
            // 
            this.uceWgHaupt.Location = new System.Drawing.Point(280, 238);
            this.uceWgHaupt.Name = "uceWgHaupt";
            this.uceWgHaupt.Size = new System.Drawing.Size(185, 21);
            this.uceWgHaupt.TabIndex = 24;
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Location = new System.Drawing.Point(10, 268);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel6.TabIndex = 25;
            this.ultraLabel6.Text = "Warengruppe";
            // 
            // tbWG
            // 
            this.tbWG.Location = new System.Drawing.Point(120, 265);
            this.tbWG.Name = "tbWG";
            this.tbWG.Size = new System.Drawing.Size(150, 21);
            this.tbWG.TabIndex = 26;
            // 
            // uceWG
            // 
            this.uceWG.Location = new System.Drawing.Point(280, 265);
            this.uceWG.Name = "uceWG";
            this.uceWG.Size = new System.Drawing.Size(185, 21);
            this.uceWG.TabIndex = 27;
            // 
            // ultraLabel16
            // 
            this.ultraLabel16.Location = new System.Drawing.Point(10, 295);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel16.TabIndex = 28;
            this.ultraLabel16.Text = "EAN";
            // 
            // tbEAN
            // 
            this.tbEAN.Location = new System.Drawing.Point(120, 292);
            this.tbEAN.Name = "tbEAN";
            this.tbEAN.Size = new System.Drawing.Size(150, 21);
            this.tbEAN.TabIndex = 29;
            // 
            // ulblTisch
            // 
            this.ulblTisch.Location = new System.Drawing.Point(10, 322);
            this.ulblTisch.Name = "ulblTisch";
            this.ulblTisch.Size = new System.Drawing.Size(105, 20);
            this.ulblTisch.TabIndex = 30;
            this.ulblTisch.Text = "Tisch";
            // 
            // tbTisch
            // 
            this.tbTisch.Location = new System.Drawing.Point(120, 319);
            this.tbTisch.Name = "tbTisch";
            this.tbTisch.Size = new System.Drawing.Size(150, 21);
            this.tbTisch.TabIndex = 31;
            // 
            // uDropDownBtnKartei
            // 
            this.uDropDownBtnKartei.Location = new System.Drawing.Point(280, 319);
            this.uDropDownBtnKartei.Name = "uDropDownBtnKartei";
            this.uDropDownBtnKartei.Size = new System.Drawing.Size(185, 21);
            this.uDropDownBtnKartei.TabIndex = 32;
            this.uDropDownBtnKartei.Text = "Kartei Sammeltisch";
            // 
            // ulblTischGruppen
            // 
            this.ulblTischGruppen.Location = new System.Drawing.Point(10, 349);
            this.ulblTischGruppen.Name = "ulblTischGruppen";
            this.ulblTischGruppen.Size = new System.Drawing.Size(105, 20);
            this.ulblTischGruppen.TabIndex = 33;
            this.ulblTischGruppen.Text = "Tischgruppen";
            // 
            // tbTischgruppen
            // 
            this.tbTischgruppen.Location = new System.Drawing.Point(120, 346);
            this.tbTischgruppen.Name = "tbTischgruppen";
            this.tbTischgruppen.Size = new System.Drawing.Size(150, 21);
            this.tbTischgruppen.TabIndex = 34;
            // 
            // uDropDownBtnTischGr
            // 
            this.uDropDownBtnTischGr.Location = new System.Drawing.Point(280, 346);
            this.uDropDownBtnTischGr.Name = "uDropDownBtnTischGr";
            this.uDropDownBtnTischGr.Size = new System.Drawing.Size(185, 21);
            this.uDropDownBtnTischGr.TabIndex = 35;
            this.uDropDownBtnTischGr.Text = "Tischgruppen";
            // 
            // ulblBonRgNr
            // 
            this.ulblBonRgNr.Location = new System.Drawing.Point(10, 376);
            this.ulblBonRgNr.Name = "ulblBonRgNr";
            this.ulblBonRgNr.Size = new System.Drawing.Size(105, 20);
            this.ulblBonRgNr.TabIndex = 36;
            this.ulblBonRgNr.Text = "Bon-Nummer";
            // 
            // tbBonRgNr
            // 
            this.tbBonRgNr.Location = new System.Drawing.Point(120, 373);
            this.tbBonRgNr.Name = "tbBonRgNr";
            this.tbBonRgNr.Size = new System.Drawing.Size(150, 21);
            this.tbBonRgNr.TabIndex = 37;
            // 
            // ultraLabel17
            // 
            this.ultraLabel17.Location = new System.Drawing.Point(10, 403);
            this.ultraLabel17.Name = "ultraLabel17";
            this.ultraLabel17.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel17.TabIndex = 38;
            this.ultraLabel17.Text = "Kasse";
            // 
            // tbKasse
            // 
            this.tbKasse.Location = new System.Drawing.Point(120, 400);
            this.tbKasse.Name = "tbKasse";
            this.tbKasse.Size = new System.Drawing.Size(150, 21);
            this.tbKasse.TabIndex = 39;
            // 
            // uDropDownBtnWS
            // 
            this.uDropDownBtnWS.Location = new System.Drawing.Point(280, 400);
            this.uDropDownBtnWS.Name = "uDropDownBtnWS";
            this.uDropDownBtnWS.Size = new System.Drawing.Size(185, 21);
            this.uDropDownBtnWS.TabIndex = 40;
            this.uDropDownBtnWS.Text = "Arbeitsstationen";
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.Location = new System.Drawing.Point(10, 430);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel7.TabIndex = 41;
            this.ultraLabel7.Text = "Betrieb";
            // 
            // tbBetrieb
            // 
            this.tbBetrieb.Location = new System.Drawing.Point(120, 427);
            this.tbBetrieb.Name = "tbBetrieb";
            this.tbBetrieb.Size = new System.Drawing.Size(150, 21);
            this.tbBetrieb.TabIndex = 42;
            // 
            // uceBetriebe
            // 
            this.uceBetriebe.Location = new System.Drawing.Point(280, 427);
            this.uceBetriebe.Name = "uceBetriebe";
            this.uceBetriebe.Size = new System.Drawing.Size(185, 21);
            this.uceBetriebe.TabIndex = 43;
            // 
            // uDropDownBtnKarten
            // 
            this.uDropDownBtnKarten.Location = new System.Drawing.Point(120, 454);
            this.uDropDownBtnKarten.Name = "uDropDownBtnKarten";
            this.uDropDownBtnKarten.Size = new System.Drawing.Size(150, 21);
            this.uDropDownBtnKarten.TabIndex = 44;
            this.uDropDownBtnKarten.Text = "Karten: Alle";
            this.uDropDownBtnKarten.ClosedUp += new System.EventHandler(this.uDropDownBtnKarten_ClosedUp);
            // 
            // ucbKarten
            // 
            this.ucbKarten.Location = new System.Drawing.Point(280, 454);
            this.ucbKarten.Name = "ucbKarten";
            this.ucbKarten.Size = new System.Drawing.Size(185, 21);
            this.ucbKarten.TabIndex = 45;
            this.ucbKarten.Text = "Alle Karten";
            this.ucbKarten.CheckedChanged += new System.EventHandler(this.ucbKarten_CheckedChanged);
            // 
            // ulblLagerVon
            // 
            this.ulblLagerVon.Location = new System.Drawing.Point(10, 484);
            this.ulblLagerVon.Name = "ulblLagerVon";
            this.ulblLagerVon.Size = new System.Drawing.Size(105, 20);
            this.ulblLagerVon.TabIndex = 46;
            this.ulblLagerVon.Text = "Lagerfassung von";
            // 
            // uceLagerVon
            // 
            this.uceLagerVon.Location = new System.Drawing.Point(120, 481);
            this.uceLagerVon.Name = "uceLagerVon";
            this.uceLagerVon.Size = new System.Drawing.Size(150, 21);
            this.uceLagerVon.TabIndex = 47;
            // 
            // ulblLagerAuf
            // 
            this.ulblLagerAuf.Location = new System.Drawing.Point(280, 484);
            this.ulblLagerAuf.Name = "ulblLagerAuf";
            this.ulblLagerAuf.Size = new System.Drawing.Size(30, 20);
            this.ulblLagerAuf.TabIndex = 48;
            this.ulblLagerAuf.Text = "auf";
            // 
            // uceLagerAuf
            // 
            this.uceLagerAuf.Location = new System.Drawing.Point(315, 481);
            this.uceLagerAuf.Name = "uceLagerAuf";
            this.uceLagerAuf.Size = new System.Drawing.Size(150, 21);
            this.uceLagerAuf.TabIndex = 49;
            // 
            // uDropDownBtnIK
            // 
            this.uDropDownBtnIK.Location = new System.Drawing.Point(120, 508);
            this.uDropDownBtnIK.Name = "uDropDownBtnIK";
            this.uDropDownBtnIK.Size = new System.Drawing.Size(150, 21);
            this.uDropDownBtnIK.TabIndex = 50;
            this.uDropDownBtnIK.Text = "Interne Konten: Keine";
            this.uDropDownBtnIK.ClosedUp += new System.EventHandler(this.uDropDownBtnIK_ClosedUp);
            // 
            // uDropDownBtnMotive
            // 
            this.uDropDownBtnMotive.Location = new System.Drawing.Point(280, 508);
            this.uDropDownBtnMotive.Name = "uDropDownBtnMotive";
            this.uDropDownBtnMotive.Size = new System.Drawing.Size(185, 21);
            this.uDropDownBtnMotive.TabIndex = 51;
            this.uDropDownBtnMotive.Text = "Motive: Alle";
            this.uDropDownBtnMotive.ClosedUp += new System.EventHandler(this.uDropDownBtnMotive_ClosedUp);
            // 
            // ultraLabel18
            // 
            this.ultraLabel18.Location = new System.Drawing.Point(10, 538);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel18.TabIndex = 52;
            this.ultraLabel18.Text = "Preis";
            // 
            // tbPreis
            // 
            this.tbPreis.Location = new System.Drawing.Point(120, 535);
            this.tbPreis.Name = "tbPreis";
            this.tbPreis.Size = new System.Drawing.Size(150, 21);
            this.tbPreis.TabIndex = 53;
            // 
            // ultraLabel19
            // 
            this.ultraLabel19.Location = new System.Drawing.Point(280, 538);
            this.ultraLabel19.Name = "ultraLabel19";
            this.ultraLabel19.Size = new System.Drawing.Size(80, 20);
            this.ultraLabel19.TabIndex = 54;
            this.ultraLabel19.Text = "Preisebene";
            // 
            // tbPreisebene
            // 
            this.tbPreisebene.Location = new System.Drawing.Point(365, 535);
            this.tbPreisebene.Name = "tbPreisebene";
            this.tbPreisebene.Size = new System.Drawing.Size(100, 21);
            this.tbPreisebene.TabIndex = 55;
            // 
            // ultraLabel20
            // 
            this.ultraLabel20.Location = new System.Drawing.Point(10, 565);
            this.ultraLabel20.Name = "ultraLabel20";
            this.ultraLabel20.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel20.TabIndex = 56;
            this.ultraLabel20.Text = "Kartei";
            // 
            // tbKartei
            // 
            this.tbKartei.Location = new System.Drawing.Point(120, 562);
            this.tbKartei.Name = "tbKartei";
            this.tbKartei.Size = new System.Drawing.Size(150, 21);
            this.tbKartei.TabIndex = 57;
            // 
            // uDropDownBtnKartei2
            // 
            this.uDropDownBtnKartei2.Location = new System.Drawing.Point(280, 562);
            this.uDropDownBtnKartei2.Name = "uDropDownBtnKartei2";
            this.uDropDownBtnKartei2.Size = new System.Drawing.Size(185, 21);
            this.uDropDownBtnKartei2.TabIndex = 58;
            this.uDropDownBtnKartei2.Text = "Kartei";
            // 
            // ultraLabel21
            // 
            this.ultraLabel21.Location = new System.Drawing.Point(10, 592);
            this.ultraLabel21.Name = "ultraLabel21";
            this.ultraLabel21.Size = new System.Drawing.Size(105, 20);
            this.ultraLabel21.TabIndex = 59;
            this.ultraLabel21.Text = "Zimmer";
            // 
            // tbZimmer
            // 
            this.tbZimmer.Location = new System.Drawing.Point(120, 589);
            this.tbZimmer.Name = "tbZimmer";
            this.tbZimmer.Size = new System.Drawing.Size(150, 21);
            this.tbZimmer.TabIndex = 60;
            // 
            // ulblGastNr
            // 
            this.ulblGastNr.Location = new System.Drawing.Point(280, 592);
            this.ulblGastNr.Name = "ulblGastNr";
            this.ulblGastNr.Size = new System.Drawing.Size(80, 20);
            this.ulblGastNr.TabIndex = 61;
            this.ulblGastNr.Text = "Gast-Nr";
            // 
            // tbGastnummer
            // 
            this.tbGastnummer.Location = new System.Drawing.Point(365, 589);
            this.tbGastnummer.Name = "tbGastnummer";
            this.tbGastnummer.Size = new System.Drawing.Size(100, 21);
            this.tbGastnummer.TabIndex = 62;
            // 
            // ucbStundenintervall
            // 
            this.ucbStundenintervall.Location = new System.Drawing.Point(10, 616);
            this.ucbStundenintervall.Name = "ucbStundenintervall";
            this.ucbStundenintervall.Size = new System.Drawing.Size(105, 21);
            this.ucbStundenintervall.TabIndex = 63;
            this.ucbStundenintervall.Text = "Stunden";
            this.ucbStundenintervall.CheckedChanged += new System.EventHandler(this.ucbStundenintervall_CheckedChanged);
            // 
            // xtbStunden
            // 
            this.xtbStunden.Location = new System.Drawing.Point(120, 616);
            this.xtbStunden.Name = "xtbStunden";
            this.xtbStunden.Size = new System.Drawing.Size(150, 21);
            this.xtbStunden.TabIndex = 64;
            this.xtbStunden.Enabled = false;
            this.xtbStunden.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            // 
            // ucbOffline
            // 
            this.ucbOffline.Location = new System.Drawing.Point(280, 616);
            this.ucbOffline.Name = "ucbOffline";
            this.ucbOffline.Size = new System.Drawing.Size(185, 21);
            this.ucbOffline.TabIndex = 65;
            this.ucbOffline.Text = "Offline-Daten";
            // 
            // rb2AlleBons
            // 
            this.rb2AlleBons.Location = new System.Drawing.Point(10, 20);
            this.rb2AlleBons.Name = "rb2AlleBons";
            this.rb2AlleBons.Size = new System.Drawing.Size(220, 21);
            this.rb2AlleBons.TabIndex = 0;
            this.rb2AlleBons.Text = "Alle Bons";
            this.rb2AlleBons.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Minusbons
            // 
            this.rb2Minusbons.Location = new System.Drawing.Point(10, 44);
            this.rb2Minusbons.Name = "rb2Minusbons";
            this.rb2Minusbons.Size = new System.Drawing.Size(220, 21);
            this.rb2Minusbons.TabIndex = 1;
            this.rb2Minusbons.Text = "Minusbons";
            this.rb2Minusbons.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            this.rb2Minusbons.MouseHover += new System.EventHandler(this.rb2Minusbons_MouseHover);
            this.rb2Minusbons.MouseLeave += new System.EventHandler(this.rb2Minusbons_MouseLeave);
            // 
            // rb2Stornos
            // 
            this.rb2Stornos.Location = new System.Drawing.Point(10, 68);
            this.rb2Stornos.Name = "rb2Stornos";
            this.rb2Stornos.Size = new System.Drawing.Size(220, 21);
            this.rb2Stornos.TabIndex = 2;
            this.rb2Stornos.Text = "Stornos";
            this.rb2Stornos.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // ucb2Stornogrund
            // 
            this.ucb2Stornogrund.Location = new System.Drawing.Point(30, 92);
            this.ucb2Stornogrund.Name = "ucb2Stornogrund";
            this.ucb2Stornogrund.Size = new System.Drawing.Size(200, 21);
            this.ucb2Stornogrund.TabIndex = 3;
            this.ucb2Stornogrund.Text = "mit Stornogrund";
            // 
            // rb2Preisaenderungen
            // 
            this.rb2Preisaenderungen.Location = new System.Drawing.Point(10, 116);
            this.rb2Preisaenderungen.Name = "rb2Preisaenderungen";
            this.rb2Preisaenderungen.Size = new System.Drawing.Size(220, 21);
            this.rb2Preisaenderungen.TabIndex = 4;
            this.rb2Preisaenderungen.Text = "Preisänderungen";
            this.rb2Preisaenderungen.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Zimmer
            // 
            this.rb2Zimmer.Location = new System.Drawing.Point(10, 140);
            this.rb2Zimmer.Name = "rb2Zimmer";
            this.rb2Zimmer.Size = new System.Drawing.Size(220, 21);
            this.rb2Zimmer.TabIndex = 5;
            this.rb2Zimmer.Text = "Zimmer";
            this.rb2Zimmer.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Sammeltisch
            // 
            this.rb2Sammeltisch.Location = new System.Drawing.Point(10, 164);
            this.rb2Sammeltisch.Name = "rb2Sammeltisch";
            this.rb2Sammeltisch.Size = new System.Drawing.Size(220, 21);
            this.rb2Sammeltisch.TabIndex = 6;
            this.rb2Sammeltisch.Text = "Umbuch. Sammeltisch";
            this.rb2Sammeltisch.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Lager
            // 
            this.rb2Lager.Location = new System.Drawing.Point(10, 188);
            this.rb2Lager.Name = "rb2Lager";
            this.rb2Lager.Size = new System.Drawing.Size(220, 21);
            this.rb2Lager.TabIndex = 7;
            this.rb2Lager.Text = "Lager";
            this.rb2Lager.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // uDropDownBtnLager
            // 
            this.uDropDownBtnLager.Location = new System.Drawing.Point(30, 212);
            this.uDropDownBtnLager.Name = "uDropDownBtnLager";
            this.uDropDownBtnLager.Size = new System.Drawing.Size(200, 21);
            this.uDropDownBtnLager.TabIndex = 8;
            this.uDropDownBtnLager.Text = "Lager Kriterien: Alle";
            this.uDropDownBtnLager.ClosedUp += new System.EventHandler(this.uDropDownBtnLager_ClosedUp);
            // 
            // rb2Abverkauf
            // 
            this.rb2Abverkauf.Location = new System.Drawing.Point(10, 236);
            this.rb2Abverkauf.Name = "rb2Abverkauf";
            this.rb2Abverkauf.Size = new System.Drawing.Size(220, 21);
            this.rb2Abverkauf.TabIndex = 9;
            this.rb2Abverkauf.Text = "Abverkauf";
            this.rb2Abverkauf.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Rg
            // 
            this.rb2Rg.Location = new System.Drawing.Point(10, 260);
            this.rb2Rg.Name = "rb2Rg";
            this.rb2Rg.Size = new System.Drawing.Size(220, 21);
            this.rb2Rg.TabIndex = 10;
            this.rb2Rg.Text = "Rechnungen";
            this.rb2Rg.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // ucb2Rg_Positionen
            // 
            this.ucb2Rg_Positionen.Location = new System.Drawing.Point(30, 284);
            this.ucb2Rg_Positionen.Name = "ucb2Rg_Positionen";
            this.ucb2Rg_Positionen.Size = new System.Drawing.Size(200, 21);
            this.ucb2Rg_Positionen.TabIndex = 11;
            this.ucb2Rg_Positionen.Text = "mit Rg-Positionen";
            this.ucb2Rg_Positionen.CheckedChanged += new System.EventHandler(this.ucb2Rg_Positionen_CheckedChanged);
            // 
            // ucb2Rg_Namen
            // 
            this.ucb2Rg_Namen.Location = new System.Drawing.Point(30, 308);
            this.ucb2Rg_Namen.Name = "ucb2Rg_Namen";
            this.ucb2Rg_Namen.Size = new System.Drawing.Size(200, 21);
            this.ucb2Rg_Namen.TabIndex = 12;
            this.ucb2Rg_Namen.Text = "mit Namen";
            // 
            // ucb2PLZ_gruppSummen
            // 
            this.ucb2PLZ_gruppSummen.Location = new System.Drawing.Point(30, 332);
            this.ucb2PLZ_gruppSummen.Name = "ucb2PLZ_gruppSummen";
            this.ucb2PLZ_gruppSummen.Size = new System.Drawing.Size(200, 21);
            this.ucb2PLZ_gruppSummen.TabIndex = 13;
            this.ucb2PLZ_gruppSummen.Text = "nur Summen je PLZ";
            // 
            // rb2RgPos
            // 
            this.rb2RgPos.Location = new System.Drawing.Point(10, 356);
            this.rb2RgPos.Name = "rb2RgPos";
            this.rb2RgPos.Size = new System.Drawing.Size(220, 21);
            this.rb2RgPos.TabIndex = 14;
            this.rb2RgPos.Text = "Rechnungspositionen";
            this.rb2RgPos.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // uDropDownBtnRgArten
            // 
            this.uDropDownBtnRgArten.Location = new System.Drawing.Point(30, 380);
            this.uDropDownBtnRgArten.Name = "uDropDownBtnRgArten";
            this.uDropDownBtnRgArten.Size = new System.Drawing.Size(200, 21);
            this.uDropDownBtnRgArten.TabIndex = 15;
            this.uDropDownBtnRgArten.Text = "Normale Rg";
            this.uDropDownBtnRgArten.ClosedUp += new System.EventHandler(this.uDropDownBtnRgArten_ClosedUp);
            // 
            // uDropDownBtnZA
            // 
            this.uDropDownBtnZA.Location = new System.Drawing.Point(30, 404);
            this.uDropDownBtnZA.Name = "uDropDownBtnZA";
            this.uDropDownBtnZA.Size = new System.Drawing.Size(200, 21);
            this.uDropDownBtnZA.TabIndex = 16;
            this.uDropDownBtnZA.Text = "Zahlungsarten: Alle";
            this.uDropDownBtnZA.ClosedUp += new System.EventHandler(this.uDropDownBtnZA_ClosedUp);
            this.uDropDownBtnZA.MouseHover += new System.EventHandler(this.uDropDownBtnZA_MouseHover);
            this.uDropDownBtnZA.MouseLeave += new System.EventHandler(this.uDropDownBtnZA_MouseLeave);
            // 
            // rb2Chipdetails
            // 
            this.rb2Chipdetails.Location = new System.Drawing.Point(10, 428);
            this.rb2Chipdetails.Name = "rb2Chipdetails";
            this.rb2Chipdetails.Size = new System.Drawing.Size(220, 21);
            this.rb2Chipdetails.TabIndex = 17;
            this.rb2Chipdetails.Text = "Chipdetails";
            this.rb2Chipdetails.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Chipgruppen
            // 
            this.rb2Chipgruppen.Location = new System.Drawing.Point(10, 452);
            this.rb2Chipgruppen.Name = "rb2Chipgruppen";
            this.rb2Chipgruppen.Size = new System.Drawing.Size(220, 21);
            this.rb2Chipgruppen.TabIndex = 18;
            this.rb2Chipgruppen.Text = "Chipgruppen";
            this.rb2Chipgruppen.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // uDropDownBtnChip
            // 
            this.uDropDownBtnChip.Location = new System.Drawing.Point(30, 476);
            this.uDropDownBtnChip.Name = "uDropDownBtnChip";
            this.uDropDownBtnChip.Size = new System.Drawing.Size(200, 21);
            this.uDropDownBtnChip.TabIndex = 19;
            this.uDropDownBtnChip.Text = "Chip-Selektionen";
            this.uDropDownBtnChip.ClosedUp += new System.EventHandler(this.uDropDownBtnChip_ClosedUp);
            this.uDropDownBtnChip.DroppingDown += new System.ComponentModel.CancelEventHandler(this.uDropDownBtnChip_DroppingDown);
            // 
            // rb2BMF
            // 
            this.rb2BMF.Location = new System.Drawing.Point(10, 500);
            this.rb2BMF.Name = "rb2BMF";
            this.rb2BMF.Size = new System.Drawing.Size(220, 21);
            this.rb2BMF.TabIndex = 20;
            this.rb2BMF.Text = "BMF-Journal";
            this.rb2BMF.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // btnBMF_Explorer
            // 
            this.btnBMF_Explorer.Location = new System.Drawing.Point(30, 524);
            this.btnBMF_Explorer.Name = "btnBMF_Explorer";
            this.btnBMF_Explorer.Size = new System.Drawing.Size(40, 21);
            this.btnBMF_Explorer.TabIndex = 21;
            this.btnBMF_Explorer.Text = "...";
            // 
            // lblBMF_Journal
            // 
            this.lblBMF_Journal.Location = new System.Drawing.Point(75, 527);
            this.lblBMF_Journal.Name = "lblBMF_Journal";
            this.lblBMF_Journal.Size = new System.Drawing.Size(155, 18);
            this.lblBMF_Journal.TabIndex = 22;
            this.lblBMF_Journal.AutoEllipsis = true;
            // 
            // rb2CC_Kiew
            // 
            this.rb2CC_Kiew.Location = new System.Drawing.Point(10, 548);
            this.rb2CC_Kiew.Name = "rb2CC_Kiew";
            this.rb2CC_Kiew.Size = new System.Drawing.Size(220, 21);
            this.rb2CC_Kiew.TabIndex = 23;
            this.rb2CC_Kiew.Text = "CC Kiew";
            this.rb2CC_Kiew.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // rb2Gaeste
            // 
            this.rb2Gaeste.Location = new System.Drawing.Point(10, 572);
            this.rb2Gaeste.Name = "rb2Gaeste";
            this.rb2Gaeste.Size = new System.Drawing.Size(220, 21);
            this.rb2Gaeste.TabIndex = 24;
            this.rb2Gaeste.Text = "Anzahl Gäste";
            this.rb2Gaeste.CheckedChanged += new System.EventHandler(this.rb2_CheckedChanged);
            // 
            // ulblKorr
            // 
            this.ulblKorr.Location = new System.Drawing.Point(10, 596);
            this.ulblKorr.Name = "ulblKorr";
            this.ulblKorr.Size = new System.Drawing.Size(220, 21);
            this.ulblKorr.TabIndex = 25;
            this.ulblKorr.Text = "Korrektur";
            this.ulblKorr.ForeColor = System.Drawing.Color.Red;
            this.ulblKorr.Visible = false;
            // 
            // ucb3Kassenbon
            // 
            this.ucb3Kassenbon.Location = new System.Drawing.Point(10, 20);
            this.ucb3Kassenbon.Name = "ucb3Kassenbon";
            this.ucb3Kassenbon.Size = new System.Drawing.Size(220, 20);
            this.ucb3Kassenbon.TabIndex = 0;
            this.ucb3Kassenbon.Text = "Kassenbons";
            this.ucb3Kassenbon.CheckedChanged += new System.EventHandler(this.ucb3Kassenbon_CheckedChanged);
            // 
            // ucb3Kredit
            // 
            this.ucb3Kredit.Location = new System.Drawing.Point(10, 42);
            this.ucb3Kredit.Name = "ucb3Kredit";
            this.ucb3Kredit.Size = new System.Drawing.Size(220, 20);
            this.ucb3Kredit.TabIndex = 1;
            this.ucb3Kredit.Text = "nur Kredit";
            this.ucb3Kredit.CheckedChanged += new System.EventHandler(this.ucb3Kredit_CheckedChanged);
            // 
            // ucb3Debit
            // 
            this.ucb3Debit.Location = new System.Drawing.Point(10, 64);
            this.ucb3Debit.Name = "ucb3Debit";
            this.ucb3Debit.Size = new System.Drawing.Size(220, 20);
            this.ucb3Debit.TabIndex = 2;
            this.ucb3Debit.Text = "Debit";
            this.ucb3Debit.CheckedChanged += new System.EventHandler(this.ucb3Debit_CheckedChanged);
            // 
            // ucb3Schankbediener
            // 
            this.ucb3Schankbediener.Location = new System.Drawing.Point(10, 86);
            this.ucb3Schankbediener.Name = "ucb3Schankbediener";
            this.ucb3Schankbediener.Size = new System.Drawing.Size(220, 20);
            this.ucb3Schankbediener.TabIndex = 3;
            this.ucb3Schankbediener.Text = "nur Schankbediener";
            this.ucb3Schankbediener.CheckedChanged += new System.EventHandler(this.ucb3Schankbediener_CheckedChanged);
            // 
            // ucb4AlleKeine
            // 
            this.ucb4AlleKeine.Location = new System.Drawing.Point(10, 20);
            this.ucb4AlleKeine.Name = "ucb4AlleKeine";
            this.ucb4AlleKeine.Size = new System.Drawing.Size(220, 20);
            this.ucb4AlleKeine.TabIndex = 0;
            this.ucb4AlleKeine.Text = "Alle / Keine";
            this.ucb4AlleKeine.CheckedChanged += new System.EventHandler(this.ucb4AlleKeine_CheckedChanged);
            // 
            // ucb4BS
            // 
            this.ucb4BS.Location = new System.Drawing.Point(10, 42);
            this.ucb4BS.Name = "ucb4BS";
            this.ucb4BS.Size = new System.Drawing.Size(220, 20);
            this.ucb4BS.TabIndex = 1;
            this.ucb4BS.Text = "BS";
            // 
            // ucb4PE
            // 
            this.ucb4PE.Location = new System.Drawing.Point(10, 64);
            this.ucb4PE.Name = "ucb4PE";
            this.ucb4PE.Size = new System.Drawing.Size(220, 20);
            this.ucb4PE.TabIndex = 2;
            this.ucb4PE.Text = "PE";
            // 
            // ucb4EV
            // 
            this.ucb4EV.Location = new System.Drawing.Point(10, 86);
            this.ucb4EV.Name = "ucb4EV";
            this.ucb4EV.Size = new System.Drawing.Size(220, 20);
            this.ucb4EV.TabIndex = 3;
            this.ucb4EV.Text = "EV";
            // 
            // ucb4KU
            // 
            this.ucb4KU.Location = new System.Drawing.Point(10, 108);
            this.ucb4KU.Name = "ucb4KU";
            this.ucb4KU.Size = new System.Drawing.Size(220, 20);
            this.ucb4KU.TabIndex = 4;
            this.ucb4KU.Text = "KU";
            // 
            // ucb4AI
            // 
            this.ucb4AI.Location = new System.Drawing.Point(10, 130);
            this.ucb4AI.Name = "ucb4AI";
            this.ucb4AI.Size = new System.Drawing.Size(220, 20);
            this.ucb4AI.TabIndex = 5;
            this.ucb4AI.Text = "AI";
            // 
            // ucb4VW
            // 
            this.ucb4VW.Location = new System.Drawing.Point(10, 152);
            this.ucb4VW.Name = "ucb4VW";
            this.ucb4VW.Size = new System.Drawing.Size(220, 20);
            this.ucb4VW.TabIndex = 6;
            this.ucb4VW.Text = "VW";
            // 
            // ucb4BR
            // 
            this.ucb4BR.Location = new System.Drawing.Point(10, 174);
            this.ucb4BR.Name = "ucb4BR";
            this.ucb4BR.Size = new System.Drawing.Size(220, 20);
            this.ucb4BR.TabIndex = 7;
            this.ucb4BR.Text = "BR";
            // 
            // ucb4SC
            // 
            this.ucb4SC.Location = new System.Drawing.Point(10, 196);
            this.ucb4SC.Name = "ucb4SC";
            this.ucb4SC.Size = new System.Drawing.Size(220, 20);
            this.ucb4SC.TabIndex = 8;
            this.ucb4SC.Text = "SC";
            // 
            // ucb4FA
            // 
            this.ucb4FA.Location = new System.Drawing.Point(10, 218);
            this.ucb4FA.Name = "ucb4FA";
            this.ucb4FA.Size = new System.Drawing.Size(220, 20);
            this.ucb4FA.TabIndex = 9;
            this.ucb4FA.Text = "FA";
            // 
            // ucb4UmsNeutral
            // 
            this.ucb4UmsNeutral.Location = new System.Drawing.Point(10, 240);
            this.ucb4UmsNeutral.Name = "ucb4UmsNeutral";
            this.ucb4UmsNeutral.Size = new System.Drawing.Size(220, 20);
            this.ucb4UmsNeutral.TabIndex = 10;
            this.ucb4UmsNeutral.Text = "Umsatzneutrale";
            // 
            // ucb4NurUmsNeutral
            // 
            this.ucb4NurUmsNeutral.Location = new System.Drawing.Point(10, 262);
            this.ucb4NurUmsNeutral.Name = "ucb4NurUmsNeutral";
            this.ucb4NurUmsNeutral.Size = new System.Drawing.Size(220, 20);
            this.ucb4NurUmsNeutral.TabIndex = 11;
            this.ucb4NurUmsNeutral.Text = "nur Umsatzneutrale";
            this.ucb4NurUmsNeutral.CheckedChanged += new System.EventHandler(this.ucb4NurUmsNeutral_CheckedChanged);
            // 
            // ucb4NurPauschal
            // 
            this.ucb4NurPauschal.Location = new System.Drawing.Point(10, 284);
            this.ucb4NurPauschal.Name = "ucb4NurPauschal";
            this.ucb4NurPauschal.Size = new System.Drawing.Size(220, 20);
            this.ucb4NurPauschal.TabIndex = 12;
            this.ucb4NurPauschal.Text = "nur Pauschalen";
            // 
            // rb5chron
            // 
            this.rb5chron.Location = new System.Drawing.Point(10, 20);
            this.rb5chron.Name = "rb5chron";
            this.rb5chron.Size = new System.Drawing.Size(220, 21);
            this.rb5chron.TabIndex = 0;
            this.rb5chron.Text = "Chronologisch";
            this.rb5chron.CheckedChanged += new System.EventHandler(this.rb5chron_CheckedChanged);
            // 
            // rb5kompArtikel
            // 
            this.rb5kompArtikel.Location = new System.Drawing.Point(10, 43);
            this.rb5kompArtikel.Name = "rb5kompArtikel";
            this.rb5kompArtikel.Size = new System.Drawing.Size(220, 21);
            this.rb5kompArtikel.TabIndex = 1;
            this.rb5kompArtikel.Text = "Kompakt Artikel";
            this.rb5kompArtikel.CheckedChanged += new System.EventHandler(this.rb5kompArtikel_CheckedChanged);
            // 
            // uDropDownBtn5kompArt
            // 
            this.uDropDownBtn5kompArt.Location = new System.Drawing.Point(30, 66);
            this.uDropDownBtn5kompArt.Name = "uDropDownBtn5kompArt";
            this.uDropDownBtn5kompArt.Size = new System.Drawing.Size(200, 21);
            this.uDropDownBtn5kompArt.TabIndex = 2;
            this.uDropDownBtn5kompArt.Text = "Optionen Kompakt Artikel";
            this.uDropDownBtn5kompArt.ClosedUp += new System.EventHandler(this.uDropDownBtn5kompArt_ClosedUp);
            // 
            // rb5kompWG
            // 
            this.rb5kompWG.Location = new System.Drawing.Point(10, 89);
            this.rb5kompWG.Name = "rb5kompWG";
            this.rb5kompWG.Size = new System.Drawing.Size(220, 21);
            this.rb5kompWG.TabIndex = 3;
            this.rb5kompWG.Text = "Kompakt Warengruppen";
            this.rb5kompWG.CheckedChanged += new System.EventHandler(this.rb5kompWG_CheckedChanged);
            // 
            // ucb5kompWGgrupp
            // 
            this.ucb5kompWGgrupp.Location = new System.Drawing.Point(30, 112);
            this.ucb5kompWGgrupp.Name = "ucb5kompWGgrupp";
            this.ucb5kompWGgrupp.Size = new System.Drawing.Size(200, 21);
            this.ucb5kompWGgrupp.TabIndex = 4;
            this.ucb5kompWGgrupp.Text = "gruppiert";
            // 
            // rb5NurSummen
            // 
            this.rb5NurSummen.Location = new System.Drawing.Point(10, 135);
            this.rb5NurSummen.Name = "rb5NurSummen";
            this.rb5NurSummen.Size = new System.Drawing.Size(220, 21);
            this.rb5NurSummen.TabIndex = 5;
            this.rb5NurSummen.Text = "Nur Summen";
            this.rb5NurSummen.CheckedChanged += new System.EventHandler(this.rb5NurSummen_CheckedChanged);
            // 
            // uDropDownBtn5kompWG_NurSummen
            // 
            this.uDropDownBtn5kompWG_NurSummen.Location = new System.Drawing.Point(30, 158);
            this.uDropDownBtn5kompWG_NurSummen.Name = "uDropDownBtn5kompWG_NurSummen";
            this.uDropDownBtn5kompWG_NurSummen.Size = new System.Drawing.Size(200, 21);
            this.uDropDownBtn5kompWG_NurSummen.TabIndex = 6;
            this.uDropDownBtn5kompWG_NurSummen.Text = "Optionen Warengruppen/Summen";
            this.uDropDownBtn5kompWG_NurSummen.ClosedUp += new System.EventHandler(this.uDropDownBtn5kompWG_NurSummen_ClosedUp);
            // 
            // ucb5GrafBeil
            // 
            this.ucb5GrafBeil.Location = new System.Drawing.Point(10, 181);
            this.ucb5GrafBeil.Name = "ucb5GrafBeil";
            this.ucb5GrafBeil.Size = new System.Drawing.Size(220, 21);
            this.ucb5GrafBeil.TabIndex = 7;
            this.ucb5GrafBeil.Text = "Graf. Beilagen anzeigen";
            // 
            // ucb5Diagramm
            // 
            this.ucb5Diagramm.Location = new System.Drawing.Point(10, 204);
            this.ucb5Diagramm.Name = "ucb5Diagramm";
            this.ucb5Diagramm.Size = new System.Drawing.Size(220, 21);
            this.ucb5Diagramm.TabIndex = 8;
            this.ucb5Diagramm.Text = "Diagramm";
            // 
            // btnGruppierung
            // 
            this.btnGruppierung.Location = new System.Drawing.Point(10, 227);
            this.btnGruppierung.Name = "btnGruppierung";
            this.btnGruppierung.Size = new System.Drawing.Size(220, 21);
            this.btnGruppierung.TabIndex = 9;
            this.btnGruppierung.Text = "Gruppierung";
            this.btnGruppierung.Click += new System.EventHandler(this.btnGruppierung_Click);
            // 
            // ultraLabel24
            // 
            this.ultraLabel24.Location = new System.Drawing.Point(10, 253);
            this.ultraLabel24.Name = "ultraLabel24";
            this.ultraLabel24.Size = new System.Drawing.Size(50, 20);
            this.ultraLabel24.TabIndex = 10;
            this.ultraLabel24.Text = "Titel";
            // 
            // tbTitel
            // 
            this.tbTitel.Location = new System.Drawing.Point(65, 250);
            this.tbTitel.Name = "tbTitel";
            this.tbTitel.Size = new System.Drawing.Size(165, 21);
            this.tbTitel.TabIndex = 11;
            // 
            // lblAusgabe
            // 
            this.lblAusgabe.Location = new System.Drawing.Point(10, 22);
            this.lblAusgabe.Name = "lblAusgabe";
            this.lblAusgabe.Size = new System.Drawing.Size(220, 18);
            this.lblAusgabe.TabIndex = 0;
            this.lblAusgabe.Text = "Ausgabe auf";
            // 
            // rbAusgabeBildschirm
            // 
            this.rbAusgabeBildschirm.Location = new System.Drawing.Point(10, 42);
            this.rbAusgabeBildschirm.Name = "rbAusgabeBildschirm";
            this.rbAusgabeBildschirm.Size = new System.Drawing.Size(100, 21);
            this.rbAusgabeBildschirm.TabIndex = 1;
            this.rbAusgabeBildschirm.Text = "Bildschirm";
            // 
            // rbAusgabeDrucker
            // 
            this.rbAusgabeDrucker.Location = new System.Drawing.Point(120, 42);
            this.rbAusgabeDrucker.Name = "rbAusgabeDrucker";
            this.rbAusgabeDrucker.Size = new System.Drawing.Size(100, 21);
            this.rbAusgabeDrucker.TabIndex = 2;
            this.rbAusgabeDrucker.Text = "Drucker";
            // 
            // ulblKassendatum
            // 
            this.ulblKassendatum.Location = new System.Drawing.Point(10, 70);
            this.ulblKassendatum.Name = "ulblKassendatum";
            this.ulblKassendatum.Size = new System.Drawing.Size(220, 20);
            this.ulblKassendatum.TabIndex = 3;
            this.ulblKassendatum.Text = "Kassendatum";
            // 
            // btnAusgabe
            // 
            this.btnAusgabe.Location = new System.Drawing.Point(10, 100);
            this.btnAusgabe.Name = "btnAusgabe";
            this.btnAusgabe.Size = new System.Drawing.Size(105, 50);
            this.btnAusgabe.TabIndex = 4;
            this.btnAusgabe.Text = "Ausgabe";
            this.btnAusgabe.Click += new System.EventHandler(this.btnAusgabe_Click);
            // 
            // btnSchliessen
            // 
            this.btnSchliessen.Location = new System.Drawing.Point(125, 100);
            this.btnSchliessen.Name = "btnSchliessen";
            this.btnSchliessen.Size = new System.Drawing.Size(105, 50);
            this.btnSchliessen.TabIndex = 5;
            this.btnSchliessen.Text = "Schließen";
            this.btnSchliessen.Click += new System.EventHandler(this.btnSchliessen_Click);
            // 
            // Wochentage (Eintrag 0 = alle)
            // 
            valueListItem1.DataValue = 0;
            valueListItem1.DisplayText = "Alle Wochentage";
            valueListItem2.DataValue = 1;
            valueListItem2.DisplayText = "Montag";
            valueListItem3.DataValue = 2;
            valueListItem3.DisplayText = "Dienstag";
            valueListItem4.DataValue = 3;
            valueListItem4.DisplayText = "Mittwoch";
            valueListItem5.DataValue = 4;
            valueListItem5.DisplayText = "Donnerstag";
            valueListItem6.DataValue = 5;
            valueListItem6.DisplayText = "Freitag";
            valueListItem7.DataValue = 6;
            valueListItem7.DisplayText = "Samstag";
            valueListItem8.DataValue = 7;
            valueListItem8.DisplayText = "Sonntag";
            this.uceWochentag.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4,
            valueListItem5,
            valueListItem6,
            valueListItem7,
            valueListItem8});
            // 
            // formZENLAVIO
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.uGroupBoxAuswahl1);
            this.Controls.Add(this.uGroupBoxAuswahl2);
            this.Controls.Add(this.uGroupBoxAuswahl3);
            this.Controls.Add(this.uGroupBoxAuswahl4);
            this.Controls.Add(this.uGroupBoxAuswahl5);
            this.Controls.Add(this.uGroupBoxAusgabe);
            this.Controls.Add(this.menuStrip1);
            this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(79)))), ((int)(((byte)(112)))));
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "formZENLAVIO";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Auswertung Protokoll Verkauf";
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAuswahl5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxAusgabe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbUhrzeitAnfangEndeDatum)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWochentag)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBediener)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbUebung)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWgHaupt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceWG)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceBetriebe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbKarten)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerVon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceLagerAuf)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbStundenintervall)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbOffline)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2Stornogrund)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2Rg_Positionen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2Rg_Namen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb2PLZ_gruppSummen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Kassenbon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Kredit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Debit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb3Schankbediener)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4AlleKeine)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4BS)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4PE)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4EV)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4KU)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4AI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4VW)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4BR)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4SC)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4FA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4UmsNeutral)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4NurUmsNeutral)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb4NurPauschal)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb5kompWGgrupp)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb5GrafBeil)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucb5Diagramm)).EndInit();
            this.uGroupBoxAuswahl1.ResumeLayout(false);
            this.uGroupBoxAuswahl1.PerformLayout();
            this.uGroupBoxAuswahl2.ResumeLayout(false);
            this.uGroupBoxAuswahl2.PerformLayout();
            this.uGroupBoxAuswahl3.ResumeLayout(false);
            this.uGroupBoxAuswahl3.PerformLayout();
            this.uGroupBoxAuswahl4.ResumeLayout(false);
            this.uGroupBoxAuswahl4.PerformLayout();
            this.uGroupBoxAuswahl5.ResumeLayout(false);
            this.uGroupBoxAuswahl5.PerformLayout();
            this.uGroupBoxAusgabe.ResumeLayout(false);
            this.uGroupBoxAusgabe.PerformLayout();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
