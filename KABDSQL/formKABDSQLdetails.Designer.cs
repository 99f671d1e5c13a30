namespace KABDSQL
{
    partial class formKABDSQLdetails
    {
        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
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
            Infragistics.Win.ValueListItem valueListItem9 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem10 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem11 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem12 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem13 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem14 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem15 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem16 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem17 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem18 = new Infragistics.Win.ValueListItem();
            this.lblBediener = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTabControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ubtnZurueck = new Infragistics.Win.Misc.UltraButton();
            this.ubtnVor = new Infragistics.Win.Misc.UltraButton();
            this.ubtnNeu = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbKurzbez = new XTextBox.XTextBox();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.tbName = new System.Windows.Forms.TextBox();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.tbCode1 = new System.Windows.Forms.TextBox();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.tbCode2 = new System.Windows.Forms.TextBox();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbCommis = new XTextBox.XTextBox();
            this.ultraLabel9 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbZimmerNr = new XTextBox.XTextBox();
            this.ultraLabel13 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbKassenlade = new XTextBox.XTextBox();
            this.ultraLabel32 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbPersonalNr = new XTextBox.XTextBox();
            this.ultraLabel33 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbBedEntgelt = new XTextBox.XTextBox();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbBargeldBestand = new XTextBox.XTextBox();
            this.ultraLabel34 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbTischvorgabe = new XTextBox.XTextBox();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.uComboEditorLager = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel38 = new Infragistics.Win.Misc.UltraLabel();
            this.uceKarte = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel39 = new Infragistics.Win.Misc.UltraLabel();
            this.uDropDownBtnWS = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel35 = new Infragistics.Win.Misc.UltraLabel();
            this.uDropDownBtnProtokoll = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraLabel36 = new Infragistics.Win.Misc.UltraLabel();
            this.uDropDownBtnInvListe = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ucbProtInvKetteBeiUmsatz0 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uGroupBoxBedienerFuer = new Infragistics.Win.Misc.UltraGroupBox();
            this.uOptionSetBedienerFuer = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.uGroupBoxRabatte = new Infragistics.Win.Misc.UltraGroupBox();
            this.uOptionSetRabatte = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.xtbRabatt1 = new XTextBox.XTextBox();
            this.xtbRabatt2 = new XTextBox.XTextBox();
            this.xtbRabatt3 = new XTextBox.XTextBox();
            this.xtbRabatt4 = new XTextBox.XTextBox();
            this.uGroupBoxRevier = new Infragistics.Win.Misc.UltraGroupBox();
            this.xtbRevierVon1 = new XTextBox.XTextBox();
            this.ultraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis1 = new XTextBox.XTextBox();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis1 = new XTextBox.XTextBox();
            this.xtbRevierVon2 = new XTextBox.XTextBox();
            this.ultraLabel11 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis2 = new XTextBox.XTextBox();
            this.ultraLabel17 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis2 = new XTextBox.XTextBox();
            this.xtbRevierVon3 = new XTextBox.XTextBox();
            this.ultraLabel12 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis3 = new XTextBox.XTextBox();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis3 = new XTextBox.XTextBox();
            this.xtbRevierVon4 = new XTextBox.XTextBox();
            this.ultraLabel14 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis4 = new XTextBox.XTextBox();
            this.ultraLabel19 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis4 = new XTextBox.XTextBox();
            this.xtbRevierVon5 = new XTextBox.XTextBox();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis5 = new XTextBox.XTextBox();
            this.ultraLabel20 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis5 = new XTextBox.XTextBox();
            this.xtbRevierVon6 = new XTextBox.XTextBox();
            this.ultraLabel22 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis6 = new XTextBox.XTextBox();
            this.ultraLabel21 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis6 = new XTextBox.XTextBox();
            this.xtbRevierVon7 = new XTextBox.XTextBox();
            this.ultraLabel24 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis7 = new XTextBox.XTextBox();
            this.ultraLabel23 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis7 = new XTextBox.XTextBox();
            this.xtbRevierVon8 = new XTextBox.XTextBox();
            this.ultraLabel26 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis8 = new XTextBox.XTextBox();
            this.ultraLabel25 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis8 = new XTextBox.XTextBox();
            this.xtbRevierVon9 = new XTextBox.XTextBox();
            this.ultraLabel28 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierBis9 = new XTextBox.XTextBox();
            this.ultraLabel27 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbRevierPreis9 = new XTextBox.XTextBox();
            this.uGroupBoxIK = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbKontoAlleKeines = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoBS = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoPE = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoEV = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoKU = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoAI = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoBR = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoSC = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKontoVW = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uGroupBoxSchankbediener = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel29 = new Infragistics.Win.Misc.UltraLabel();
            this.tbSchankbediener = new System.Windows.Forms.TextBox();
            this.uGroupBoxBerechtigungen = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbRechnung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbZwischenrechnung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMwStRechnung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgAendernAktuell = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgAendernFrueherZA = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgAusdruckAktuell = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgAusdruckFrueher = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgStornieren = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRgAendernStornoSperren = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischUmbuchen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischUmbuchenBon = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbZimmerBuchen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischuebergabe = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischuebernahme = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbPGM = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKartei = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbPreisaenderung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbSchank = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uceSchank = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.uOptionSetMinusmenge = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.uGroupBoxDiverses = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbSofortkorrektur = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbKartenwechsel = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTerminaljournal = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMaison = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbNurEigeneTische = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbAlleTischeAbrechnen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbSammeltischBuchen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbSammeltischAbrechnen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbSB_ZW_Bon = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbOffeneTischeDrucken = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbAdressUebersicht = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbUmsatzabfrage = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbAnzahlung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMenubestellung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbZeiterfassung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbUebungBondruck = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uGroupBoxChip = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbChipAufwerten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbChipLoeschen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbChipNeu = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uGroupBoxTischplan = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbTischVerschieben = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischgestaltung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbRaumgestaltung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMitZiStarten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMitBelTiStarten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbStammgaeste = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbZimmerzuordnung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischplanDrucken = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischreservierung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel37 = new Infragistics.Win.Misc.UltraLabel();
            this.uceRaeume = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uGroupBoxLager = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbLagerfassung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbWareneingang = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbIstbestand = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFassungAufHL = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbLagerNichtVeraendern = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbLagerUmbuchen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbLagerUmbuchenVorgabe = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel30 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbLagerUmbuchenVon = new XTextBox.XTextBox();
            this.ultraLabel31 = new Infragistics.Win.Misc.UltraLabel();
            this.xtbLagerUmbuchenNach = new XTextBox.XTextBox();
            this.upccProtokoll = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccInvListe = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.upccWS = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorLager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceKarte)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxBedienerFuer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uOptionSetBedienerFuer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxRabatte)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uOptionSetRabatte)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxRevier)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxIK)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxSchankbediener)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxBerechtigungen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceSchank)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uOptionSetMinusmenge)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxDiverses)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxChip)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxTischplan)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceRaeume)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxLager)).BeginInit();
            this.ultraTabControl1.SuspendLayout();
            this.ultraTabPageControl1.SuspendLayout();
            this.ultraTabPageControl2.SuspendLayout();
            this.uGroupBoxBedienerFuer.SuspendLayout();
            this.uGroupBoxRabatte.SuspendLayout();
            this.uGroupBoxRevier.SuspendLayout();
            this.uGroupBoxIK.SuspendLayout();
            this.uGroupBoxSchankbediener.SuspendLayout();
            this.uGroupBoxBerechtigungen.SuspendLayout();
            this.uGroupBoxDiverses.SuspendLayout();
            this.uGroupBoxChip.SuspendLayout();
            this.uGroupBoxTischplan.SuspendLayout();
            this.uGroupBoxLager.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblBediener
            // 
            this.lblBediener.Location = new System.Drawing.Point(12, 9);
            this.lblBediener.Name = "lblBediener";
            this.lblBediener.Size = new System.Drawing.Size(700, 24);
            this.lblBediener.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBediener.TabIndex = 0;
            // 
            // ultraTabControl1
            // 
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl1);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl2);
            this.ultraTabControl1.Location = new System.Drawing.Point(12, 40);
            this.ultraTabControl1.Name = "ultraTabControl1";
            this.ultraTabControl1.Size = new System.Drawing.Size(976, 580);
            this.ultraTabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraTabControl1.TabIndex = 1;
            // 
            // ubtnZurueck
            // 
            this.ubtnZurueck.Location = new System.Drawing.Point(12, 632);
            this.ubtnZurueck.Name = "ubtnZurueck";
            this.ubtnZurueck.Size = new System.Drawing.Size(60, 50);
            this.ubtnZurueck.Text = "<";
            this.ubtnZurueck.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnZurueck.TabIndex = 2;
            this.ubtnZurueck.Click += new System.EventHandler(this.ubtnZurueck_Click);
            // 
            // ubtnVor
            // 
            this.ubtnVor.Location = new System.Drawing.Point(78, 632);
            this.ubtnVor.Name = "ubtnVor";
            this.ubtnVor.Size = new System.Drawing.Size(60, 50);
            this.ubtnVor.Text = ">";
            this.ubtnVor.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnVor.TabIndex = 3;
            this.ubtnVor.Click += new System.EventHandler(this.ubtnVor_Click);
            // 
            // ubtnNeu
            // 
            this.ubtnNeu.Location = new System.Drawing.Point(160, 632);
            this.ubtnNeu.Name = "ubtnNeu";
            this.ubtnNeu.Size = new System.Drawing.Size(120, 50);
            this.ubtnNeu.Text = "Neu";
            this.ubtnNeu.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ubtnNeu.TabIndex = 4;
            this.ubtnNeu.Click += new System.EventHandler(this.ubtnNeu_Click);
            // 
            // uBtnSpeichern
            // 
            this.uBtnSpeichern.Location = new System.Drawing.Point(742, 632);
            this.uBtnSpeichern.Name = "uBtnSpeichern";
            this.uBtnSpeichern.Size = new System.Drawing.Size(120, 50);
            this.uBtnSpeichern.Text = "Speichern";
            this.uBtnSpeichern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.uBtnSpeichern.TabIndex = 5;
            this.uBtnSpeichern.Click += new System.EventHandler(this.uBtnSpeichern_Click);
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Location = new System.Drawing.Point(868, 632);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(120, 50);
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.uBtnSchliessen.TabIndex = 6;
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel1);
            this.ultraTabPageControl1.Controls.Add(this.xtbKurzbez);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel2);
            this.ultraTabPageControl1.Controls.Add(this.tbName);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel5);
            this.ultraTabPageControl1.Controls.Add(this.tbCode1);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel7);
            this.ultraTabPageControl1.Controls.Add(this.tbCode2);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel8);
            this.ultraTabPageControl1.Controls.Add(this.xtbCommis);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel9);
            this.ultraTabPageControl1.Controls.Add(this.xtbZimmerNr);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel13);
            this.ultraTabPageControl1.Controls.Add(this.xtbKassenlade);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel32);
            this.ultraTabPageControl1.Controls.Add(this.xtbPersonalNr);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel33);
            this.ultraTabPageControl1.Controls.Add(this.xtbBedEntgelt);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel3);
            this.ultraTabPageControl1.Controls.Add(this.xtbBargeldBestand);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel34);
            this.ultraTabPageControl1.Controls.Add(this.xtbTischvorgabe);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel4);
            this.ultraTabPageControl1.Controls.Add(this.uComboEditorLager);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel38);
            this.ultraTabPageControl1.Controls.Add(this.uceKarte);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel39);
            this.ultraTabPageControl1.Controls.Add(this.uDropDownBtnWS);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel35);
            this.ultraTabPageControl1.Controls.Add(this.uDropDownBtnProtokoll);
            this.ultraTabPageControl1.Controls.Add(this.ultraLabel36);
            this.ultraTabPageControl1.Controls.Add(this.uDropDownBtnInvListe);
            this.ultraTabPageControl1.Controls.Add(this.ucbProtInvKetteBeiUmsatz0);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxBedienerFuer);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxRabatte);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxRevier);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxIK);
            this.ultraTabPageControl1.Controls.Add(this.uGroupBoxSchankbediener);
            this.ultraTabPageControl1.Location = new System.Drawing.Point(4, 22);
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            this.ultraTabPageControl1.Size = new System.Drawing.Size(968, 554);
            this.ultraTabPageControl1.Text = "Bediener";
            this.ultraTabPageControl1.TabIndex = 0;
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.uGroupBoxBerechtigungen);
            this.ultraTabPageControl2.Controls.Add(this.uGroupBoxDiverses);
            this.ultraTabPageControl2.Controls.Add(this.uGroupBoxChip);
            this.ultraTabPageControl2.Controls.Add(this.uGroupBoxTischplan);
            this.ultraTabPageControl2.Controls.Add(this.uGroupBoxLager);
            this.ultraTabPageControl2.Location = new System.Drawing.Point(4, 22);
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            this.ultraTabPageControl2.Size = new System.Drawing.Size(968, 554);
            this.ultraTabPageControl2.Text = "Berechtigungen";
            this.ultraTabPageControl2.TabIndex = 1;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(12, 15);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel1.Text = "Kurzbez.";
            this.ultraLabel1.TabIndex = 0;
            // 
            // xtbKurzbez
            // 
            this.xtbKurzbez.Location = new System.Drawing.Point(130, 12);
            this.xtbKurzbez.Name = "xtbKurzbez";
            this.xtbKurzbez.Size = new System.Drawing.Size(60, 20);
            this.xtbKurzbez.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbKurzbez.MaxLength = 4;
            this.xtbKurzbez.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.xtbKurzbez.TabIndex = 1;
            this.xtbKurzbez.Leave += new System.EventHandler(this.xtbKurzbez_Leave);
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(12, 45);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel2.Text = "Name";
            this.ultraLabel2.TabIndex = 2;
            // 
            // tbName
            // 
            this.tbName.Location = new System.Drawing.Point(130, 42);
            this.tbName.Name = "tbName";
            this.tbName.Size = new System.Drawing.Size(230, 20);
            this.tbName.MaxLength = 60;
            this.tbName.TabIndex = 3;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Location = new System.Drawing.Point(12, 75);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel5.Text = "Code 1";
            this.ultraLabel5.TabIndex = 4;
            // 
            // tbCode1
            // 
            this.tbCode1.Location = new System.Drawing.Point(130, 72);
            this.tbCode1.Name = "tbCode1";
            this.tbCode1.Size = new System.Drawing.Size(150, 20);
            this.tbCode1.MaxLength = 20;
            this.tbCode1.TabIndex = 5;
            // 
            // ultraLabel7
            // 
            this.ultraLabel7.Location = new System.Drawing.Point(12, 105);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel7.Text = "Code 2";
            this.ultraLabel7.TabIndex = 6;
            // 
            // tbCode2
            // 
            this.tbCode2.Location = new System.Drawing.Point(130, 102);
            this.tbCode2.Name = "tbCode2";
            this.tbCode2.Size = new System.Drawing.Size(150, 20);
            this.tbCode2.MaxLength = 20;
            this.tbCode2.TabIndex = 7;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Location = new System.Drawing.Point(12, 135);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel8.Text = "arbeitet für";
            this.ultraLabel8.TabIndex = 8;
            // 
            // xtbCommis
            // 
            this.xtbCommis.Location = new System.Drawing.Point(130, 132);
            this.xtbCommis.Name = "xtbCommis";
            this.xtbCommis.Size = new System.Drawing.Size(60, 20);
            this.xtbCommis.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbCommis.MaxLength = 4;
            this.xtbCommis.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.xtbCommis.TabIndex = 9;
            // 
            // ultraLabel9
            // 
            this.ultraLabel9.Location = new System.Drawing.Point(12, 165);
            this.ultraLabel9.Name = "ultraLabel9";
            this.ultraLabel9.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel9.Text = "Zimmer-Nr.";
            this.ultraLabel9.TabIndex = 10;
            // 
            // xtbZimmerNr
            // 
            this.xtbZimmerNr.Location = new System.Drawing.Point(130, 162);
            this.xtbZimmerNr.Name = "xtbZimmerNr";
            this.xtbZimmerNr.Size = new System.Drawing.Size(80, 20);
            this.xtbZimmerNr.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbZimmerNr.DigitsPredecimal = 6;
            this.xtbZimmerNr.ShowGroupSeparator = false;
            this.xtbZimmerNr.TabIndex = 11;
            // 
            // ultraLabel13
            // 
            this.ultraLabel13.Location = new System.Drawing.Point(12, 195);
            this.ultraLabel13.Name = "ultraLabel13";
            this.ultraLabel13.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel13.Text = "Kassenlade";
            this.ultraLabel13.TabIndex = 12;
            // 
            // xtbKassenlade
            // 
            this.xtbKassenlade.Location = new System.Drawing.Point(130, 192);
            this.xtbKassenlade.Name = "xtbKassenlade";
            this.xtbKassenlade.Size = new System.Drawing.Size(40, 20);
            this.xtbKassenlade.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbKassenlade.DigitsPredecimal = 2;
            this.xtbKassenlade.ShowGroupSeparator = false;
            this.xtbKassenlade.TabIndex = 13;
            // 
            // ultraLabel32
            // 
            this.ultraLabel32.Location = new System.Drawing.Point(12, 225);
            this.ultraLabel32.Name = "ultraLabel32";
            this.ultraLabel32.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel32.Text = "Personal-Nr.";
            this.ultraLabel32.TabIndex = 14;
            // 
            // xtbPersonalNr
            // 
            this.xtbPersonalNr.Location = new System.Drawing.Point(130, 222);
            this.xtbPersonalNr.Name = "xtbPersonalNr";
            this.xtbPersonalNr.Size = new System.Drawing.Size(100, 20);
            this.xtbPersonalNr.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbPersonalNr.DigitsPredecimal = 9;
            this.xtbPersonalNr.ShowGroupSeparator = false;
            this.xtbPersonalNr.TabIndex = 15;
            // 
            // ultraLabel33
            // 
            this.ultraLabel33.Location = new System.Drawing.Point(12, 255);
            this.ultraLabel33.Name = "ultraLabel33";
            this.ultraLabel33.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel33.Text = "Bed.-Entgelt";
            this.ultraLabel33.TabIndex = 16;
            // 
            // xtbBedEntgelt
            // 
            this.xtbBedEntgelt.Location = new System.Drawing.Point(130, 252);
            this.xtbBedEntgelt.Name = "xtbBedEntgelt";
            this.xtbBedEntgelt.Size = new System.Drawing.Size(80, 20);
            this.xtbBedEntgelt.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBedEntgelt.DigitsPredecimal = 6;
            this.xtbBedEntgelt.ShowGroupSeparator = false;
            this.xtbBedEntgelt.TabIndex = 17;
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Location = new System.Drawing.Point(12, 285);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel3.Text = "Bargeld heute";
            this.ultraLabel3.TabIndex = 18;
            // 
            // xtbBargeldBestand
            // 
            this.xtbBargeldBestand.Location = new System.Drawing.Point(130, 282);
            this.xtbBargeldBestand.Name = "xtbBargeldBestand";
            this.xtbBargeldBestand.Size = new System.Drawing.Size(100, 20);
            this.xtbBargeldBestand.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBargeldBestand.DigitsPredecimal = 9;
            this.xtbBargeldBestand.DigitsDecimal = 2;
            this.xtbBargeldBestand.AcceptMinus = true;
            this.xtbBargeldBestand.TabIndex = 19;
            // 
            // ultraLabel34
            // 
            this.ultraLabel34.Location = new System.Drawing.Point(12, 315);
            this.ultraLabel34.Name = "ultraLabel34";
            this.ultraLabel34.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel34.Text = "Tischvorgabe";
            this.ultraLabel34.TabIndex = 20;
            // 
            // xtbTischvorgabe
            // 
            this.xtbTischvorgabe.Location = new System.Drawing.Point(130, 312);
            this.xtbTischvorgabe.Name = "xtbTischvorgabe";
            this.xtbTischvorgabe.Size = new System.Drawing.Size(100, 20);
            this.xtbTischvorgabe.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischvorgabe.DigitsPredecimal = 9;
            this.xtbTischvorgabe.TabIndex = 21;
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Location = new System.Drawing.Point(12, 345);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel4.Text = "Lager";
            this.ultraLabel4.TabIndex = 22;
            // 
            // uComboEditorLager
            // 
            this.uComboEditorLager.Location = new System.Drawing.Point(130, 342);
            this.uComboEditorLager.Name = "uComboEditorLager";
            this.uComboEditorLager.Size = new System.Drawing.Size(230, 21);
            this.uComboEditorLager.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorLager.TabIndex = 23;
            // 
            // ultraLabel38
            // 
            this.ultraLabel38.Location = new System.Drawing.Point(12, 375);
            this.ultraLabel38.Name = "ultraLabel38";
            this.ultraLabel38.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel38.Text = "Karte";
            this.ultraLabel38.TabIndex = 24;
            // 
            // uceKarte
            // 
            this.uceKarte.Location = new System.Drawing.Point(130, 372);
            this.uceKarte.Name = "uceKarte";
            this.uceKarte.Size = new System.Drawing.Size(230, 21);
            this.uceKarte.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceKarte.TabIndex = 25;
            // 
            // ultraLabel39
            // 
            this.ultraLabel39.Location = new System.Drawing.Point(12, 405);
            this.ultraLabel39.Name = "ultraLabel39";
            this.ultraLabel39.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel39.Text = "Arbeitsplätze";
            this.ultraLabel39.TabIndex = 26;
            // 
            // uDropDownBtnWS
            // 
            this.uDropDownBtnWS.Location = new System.Drawing.Point(130, 402);
            this.uDropDownBtnWS.Name = "uDropDownBtnWS";
            this.uDropDownBtnWS.Size = new System.Drawing.Size(230, 23);
            this.uDropDownBtnWS.Text = "Alle";
            this.uDropDownBtnWS.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnWS.TabIndex = 27;
            this.uDropDownBtnWS.ClosedUp += new System.EventHandler(this.uDropDownBtnWS_ClosedUp);
            // 
            // ultraLabel35
            // 
            this.ultraLabel35.Location = new System.Drawing.Point(12, 435);
            this.ultraLabel35.Name = "ultraLabel35";
            this.ultraLabel35.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel35.Text = "Protokollkette";
            this.ultraLabel35.TabIndex = 28;
            // 
            // uDropDownBtnProtokoll
            // 
            this.uDropDownBtnProtokoll.Location = new System.Drawing.Point(130, 432);
            this.uDropDownBtnProtokoll.Name = "uDropDownBtnProtokoll";
            this.uDropDownBtnProtokoll.Size = new System.Drawing.Size(230, 23);
            this.uDropDownBtnProtokoll.Text = "Keine";
            this.uDropDownBtnProtokoll.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnProtokoll.TabIndex = 29;
            this.uDropDownBtnProtokoll.ClosedUp += new System.EventHandler(this.uDropDownBtnProtokoll_ClosedUp);
            // 
            // ultraLabel36
            // 
            this.ultraLabel36.Location = new System.Drawing.Point(12, 465);
            this.ultraLabel36.Name = "ultraLabel36";
            this.ultraLabel36.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel36.Text = "Inventurkette";
            this.ultraLabel36.TabIndex = 30;
            // 
            // uDropDownBtnInvListe
            // 
            this.uDropDownBtnInvListe.Location = new System.Drawing.Point(130, 462);
            this.uDropDownBtnInvListe.Name = "uDropDownBtnInvListe";
            this.uDropDownBtnInvListe.Size = new System.Drawing.Size(230, 23);
            this.uDropDownBtnInvListe.Text = "Keine";
            this.uDropDownBtnInvListe.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
            this.uDropDownBtnInvListe.TabIndex = 31;
            this.uDropDownBtnInvListe.ClosedUp += new System.EventHandler(this.uDropDownBtnInvListe_ClosedUp);
            // 
            // ucbProtInvKetteBeiUmsatz0
            // 
            this.ucbProtInvKetteBeiUmsatz0.Location = new System.Drawing.Point(130, 492);
            this.ucbProtInvKetteBeiUmsatz0.Name = "ucbProtInvKetteBeiUmsatz0";
            this.ucbProtInvKetteBeiUmsatz0.Size = new System.Drawing.Size(230, 20);
            this.ucbProtInvKetteBeiUmsatz0.Text = "Ketten auch bei Umsatz 0";
            this.ucbProtInvKetteBeiUmsatz0.TabIndex = 32;
            // 
            // uGroupBoxBedienerFuer
            // 
            this.uGroupBoxBedienerFuer.Controls.Add(this.uOptionSetBedienerFuer);
            this.uGroupBoxBedienerFuer.Location = new System.Drawing.Point(380, 6);
            this.uGroupBoxBedienerFuer.Name = "uGroupBoxBedienerFuer";
            this.uGroupBoxBedienerFuer.Size = new System.Drawing.Size(180, 270);
            this.uGroupBoxBedienerFuer.Text = "Bediener für";
            this.uGroupBoxBedienerFuer.TabIndex = 33;
            // 
            // uOptionSetBedienerFuer
            // 
            this.uOptionSetBedienerFuer.Location = new System.Drawing.Point(8, 20);
            this.uOptionSetBedienerFuer.Name = "uOptionSetBedienerFuer";
            this.uOptionSetBedienerFuer.Size = new System.Drawing.Size(160, 240);
            valueListItem1.DataValue = "A";
            valueListItem1.DisplayText = "Alles";
            valueListItem2.DataValue = "U";
            valueListItem2.DisplayText = "Übung";
            valueListItem3.DataValue = "B";
            valueListItem3.DisplayText = "Besprechung";
            valueListItem4.DataValue = "P";
            valueListItem4.DisplayText = "Personal";
            valueListItem5.DataValue = "E";
            valueListItem5.DisplayText = "Eigenverbrauch";
            valueListItem6.DataValue = "K";
            valueListItem6.DisplayText = "Küche";
            valueListItem7.DataValue = "I";
            valueListItem7.DisplayText = "All inclusive";
            valueListItem8.DataValue = "F";
            valueListItem8.DisplayText = "Fassung";
            valueListItem9.DataValue = "S";
            valueListItem9.DisplayText = "Schank";
            this.uOptionSetBedienerFuer.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4,
            valueListItem5,
            valueListItem6,
            valueListItem7,
            valueListItem8,
            valueListItem9});
            this.uOptionSetBedienerFuer.TabIndex = 0;
            // 
            // uGroupBoxRabatte
            // 
            this.uGroupBoxRabatte.Controls.Add(this.uOptionSetRabatte);
            this.uGroupBoxRabatte.Controls.Add(this.xtbRabatt1);
            this.uGroupBoxRabatte.Controls.Add(this.xtbRabatt2);
            this.uGroupBoxRabatte.Controls.Add(this.xtbRabatt3);
            this.uGroupBoxRabatte.Controls.Add(this.xtbRabatt4);
            this.uGroupBoxRabatte.Location = new System.Drawing.Point(380, 286);
            this.uGroupBoxRabatte.Name = "uGroupBoxRabatte";
            this.uGroupBoxRabatte.Size = new System.Drawing.Size(180, 250);
            this.uGroupBoxRabatte.Text = "Rabatte";
            this.uGroupBoxRabatte.TabIndex = 34;
            // 
            // uOptionSetRabatte
            // 
            this.uOptionSetRabatte.Location = new System.Drawing.Point(8, 20);
            this.uOptionSetRabatte.Name = "uOptionSetRabatte";
            this.uOptionSetRabatte.Size = new System.Drawing.Size(160, 80);
            valueListItem10.DataValue = 0;
            valueListItem10.DisplayText = "Rabatt sperren";
            valueListItem11.DataValue = 1;
            valueListItem11.DisplayText = "beliebiger Rabatt";
            valueListItem12.DataValue = 2;
            valueListItem12.DisplayText = "Rabattstaffel";
            this.uOptionSetRabatte.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem10,
            valueListItem11,
            valueListItem12});
            this.uOptionSetRabatte.TabIndex = 0;
            this.uOptionSetRabatte.ValueChanged += new System.EventHandler(this.uOptionSetRabatte_ValueChanged);
            // 
            // xtbRabatt1
            // 
            this.xtbRabatt1.Location = new System.Drawing.Point(40, 104);
            this.xtbRabatt1.Name = "xtbRabatt1";
            this.xtbRabatt1.Size = new System.Drawing.Size(70, 20);
            this.xtbRabatt1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRabatt1.DigitsPredecimal = 3;
            this.xtbRabatt1.Enabled = false;
            this.xtbRabatt1.TabIndex = 1;
            // 
            // xtbRabatt2
            // 
            this.xtbRabatt2.Location = new System.Drawing.Point(40, 134);
            this.xtbRabatt2.Name = "xtbRabatt2";
            this.xtbRabatt2.Size = new System.Drawing.Size(70, 20);
            this.xtbRabatt2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRabatt2.DigitsPredecimal = 3;
            this.xtbRabatt2.Enabled = false;
            this.xtbRabatt2.TabIndex = 2;
            // 
            // xtbRabatt3
            // 
            this.xtbRabatt3.Location = new System.Drawing.Point(40, 164);
            this.xtbRabatt3.Name = "xtbRabatt3";
            this.xtbRabatt3.Size = new System.Drawing.Size(70, 20);
            this.xtbRabatt3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRabatt3.DigitsPredecimal = 3;
            this.xtbRabatt3.Enabled = false;
            this.xtbRabatt3.TabIndex = 3;
            // 
            // xtbRabatt4
            // 
            this.xtbRabatt4.Location = new System.Drawing.Point(40, 194);
            this.xtbRabatt4.Name = "xtbRabatt4";
            this.xtbRabatt4.Size = new System.Drawing.Size(70, 20);
            this.xtbRabatt4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRabatt4.DigitsPredecimal = 3;
            this.xtbRabatt4.Enabled = false;
            this.xtbRabatt4.TabIndex = 4;
            // 
            // uGroupBoxRevier
            // 
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon1);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel10);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis1);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel16);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis1);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon2);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel11);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis2);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel17);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis2);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon3);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel12);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis3);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel18);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis3);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon4);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel14);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis4);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel19);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis4);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon5);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel15);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis5);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel20);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis5);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon6);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel22);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis6);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel21);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis6);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon7);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel24);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis7);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel23);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis7);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon8);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel26);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis8);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel25);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis8);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierVon9);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel28);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierBis9);
            this.uGroupBoxRevier.Controls.Add(this.ultraLabel27);
            this.uGroupBoxRevier.Controls.Add(this.xtbRevierPreis9);
            this.uGroupBoxRevier.Location = new System.Drawing.Point(580, 6);
            this.uGroupBoxRevier.Name = "uGroupBoxRevier";
            this.uGroupBoxRevier.Size = new System.Drawing.Size(375, 300);
            this.uGroupBoxRevier.Text = "Reviere (Tisch von - bis, Preisebene)";
            this.uGroupBoxRevier.TabIndex = 35;
            // 
            // xtbRevierVon1
            // 
            this.xtbRevierVon1.Location = new System.Drawing.Point(10, 22);
            this.xtbRevierVon1.Name = "xtbRevierVon1";
            this.xtbRevierVon1.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon1.DigitsPredecimal = 9;
            this.xtbRevierVon1.TabIndex = 0;
            // 
            // ultraLabel10
            // 
            this.ultraLabel10.Location = new System.Drawing.Point(106, 25);
            this.ultraLabel10.Name = "ultraLabel10";
            this.ultraLabel10.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel10.Text = "bis";
            this.ultraLabel10.TabIndex = 1;
            // 
            // xtbRevierBis1
            // 
            this.xtbRevierBis1.Location = new System.Drawing.Point(140, 22);
            this.xtbRevierBis1.Name = "xtbRevierBis1";
            this.xtbRevierBis1.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis1.DigitsPredecimal = 9;
            this.xtbRevierBis1.TabIndex = 2;
            // 
            // ultraLabel16
            // 
            this.ultraLabel16.Location = new System.Drawing.Point(240, 25);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel16.Text = "Preisebene";
            this.ultraLabel16.TabIndex = 3;
            // 
            // xtbRevierPreis1
            // 
            this.xtbRevierPreis1.Location = new System.Drawing.Point(315, 22);
            this.xtbRevierPreis1.Name = "xtbRevierPreis1";
            this.xtbRevierPreis1.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis1.DigitsPredecimal = 2;
            this.xtbRevierPreis1.TabIndex = 4;
            // 
            // xtbRevierVon2
            // 
            this.xtbRevierVon2.Location = new System.Drawing.Point(10, 52);
            this.xtbRevierVon2.Name = "xtbRevierVon2";
            this.xtbRevierVon2.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon2.DigitsPredecimal = 9;
            this.xtbRevierVon2.TabIndex = 5;
            // 
            // ultraLabel11
            // 
            this.ultraLabel11.Location = new System.Drawing.Point(106, 55);
            this.ultraLabel11.Name = "ultraLabel11";
            this.ultraLabel11.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel11.Text = "bis";
            this.ultraLabel11.TabIndex = 6;
            // 
            // xtbRevierBis2
            // 
            this.xtbRevierBis2.Location = new System.Drawing.Point(140, 52);
            this.xtbRevierBis2.Name = "xtbRevierBis2";
            this.xtbRevierBis2.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis2.DigitsPredecimal = 9;
            this.xtbRevierBis2.TabIndex = 7;
            // 
            // ultraLabel17
            // 
            this.ultraLabel17.Location = new System.Drawing.Point(240, 55);
            this.ultraLabel17.Name = "ultraLabel17";
            this.ultraLabel17.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel17.Text = "Preisebene";
            this.ultraLabel17.TabIndex = 8;
            // 
            // xtbRevierPreis2
            // 
            this.xtbRevierPreis2.Location = new System.Drawing.Point(315, 52);
            this.xtbRevierPreis2.Name = "xtbRevierPreis2";
            this.xtbRevierPreis2.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis2.DigitsPredecimal = 2;
            this.xtbRevierPreis2.TabIndex = 9;
            // 
            // xtbRevierVon3
            // 
            this.xtbRevierVon3.Location = new System.Drawing.Point(10, 82);
            this.xtbRevierVon3.Name = "xtbRevierVon3";
            this.xtbRevierVon3.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon3.DigitsPredecimal = 9;
            this.xtbRevierVon3.TabIndex = 10;
            // 
            // ultraLabel12
            // 
            this.ultraLabel12.Location = new System.Drawing.Point(106, 85);
            this.ultraLabel12.Name = "ultraLabel12";
            this.ultraLabel12.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel12.Text = "bis";
            this.ultraLabel12.TabIndex = 11;
            // 
            // xtbRevierBis3
            // 
            this.xtbRevierBis3.Location = new System.Drawing.Point(140, 82);
            this.xtbRevierBis3.Name = "xtbRevierBis3";
            this.xtbRevierBis3.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis3.DigitsPredecimal = 9;
            this.xtbRevierBis3.TabIndex = 12;
            // 
            // ultraLabel18
            // 
            this.ultraLabel18.Location = new System.Drawing.Point(240, 85);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel18.Text = "Preisebene";
            this.ultraLabel18.TabIndex = 13;
            // 
            // xtbRevierPreis3
            // 
            this.xtbRevierPreis3.Location = new System.Drawing.Point(315, 82);
            this.xtbRevierPreis3.Name = "xtbRevierPreis3";
            this.xtbRevierPreis3.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis3.DigitsPredecimal = 2;
            this.xtbRevierPreis3.TabIndex = 14;
            // 
            // xtbRevierVon4
            // 
            this.xtbRevierVon4.Location = new System.Drawing.Point(10, 112);
            this.xtbRevierVon4.Name = "xtbRevierVon4";
            this.xtbRevierVon4.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon4.DigitsPredecimal = 9;
            this.xtbRevierVon4.TabIndex = 15;
            // 
            // ultraLabel14
            // 
            this.ultraLabel14.Location = new System.Drawing.Point(106, 115);
            this.ultraLabel14.Name = "ultraLabel14";
            this.ultraLabel14.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel14.Text = "bis";
            this.ultraLabel14.TabIndex = 16;
            // 
            // xtbRevierBis4
            // 
            this.xtbRevierBis4.Location = new System.Drawing.Point(140, 112);
            this.xtbRevierBis4.Name = "xtbRevierBis4";
            this.xtbRevierBis4.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis4.DigitsPredecimal = 9;
            this.xtbRevierBis4.TabIndex = 17;
            // 
            // ultraLabel19
            // 
            this.ultraLabel19.Location = new System.Drawing.Point(240, 115);
            this.ultraLabel19.Name = "ultraLabel19";
            this.ultraLabel19.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel19.Text = "Preisebene";
            this.ultraLabel19.TabIndex = 18;
            // 
            // xtbRevierPreis4
            // 
            this.xtbRevierPreis4.Location = new System.Drawing.Point(315, 112);
            this.xtbRevierPreis4.Name = "xtbRevierPreis4";
            this.xtbRevierPreis4.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis4.DigitsPredecimal = 2;
            this.xtbRevierPreis4.TabIndex = 19;
            // 
            // xtbRevierVon5
            // 
            this.xtbRevierVon5.Location = new System.Drawing.Point(10, 142);
            this.xtbRevierVon5.Name = "xtbRevierVon5";
            this.xtbRevierVon5.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon5.DigitsPredecimal = 9;
            this.xtbRevierVon5.TabIndex = 20;
            // 
            // ultraLabel15
            // 
            this.ultraLabel15.Location = new System.Drawing.Point(106, 145);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel15.Text = "bis";
            this.ultraLabel15.TabIndex = 21;
            // 
            // xtbRevierBis5
            // 
            this.xtbRevierBis5.Location = new System.Drawing.Point(140, 142);
            this.xtbRevierBis5.Name = "xtbRevierBis5";
            this.xtbRevierBis5.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis5.DigitsPredecimal = 9;
            this.xtbRevierBis5.TabIndex = 22;
            // 
            // ultraLabel20
            // 
            this.ultraLabel20.Location = new System.Drawing.Point(240, 145);
            this.ultraLabel20.Name = "ultraLabel20";
            this.ultraLabel20.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel20.Text = "Preisebene";
            this.ultraLabel20.TabIndex = 23;
            // 
            // xtbRevierPreis5
            // 
            this.xtbRevierPreis5.Location = new System.Drawing.Point(315, 142);
            this.xtbRevierPreis5.Name = "xtbRevierPreis5";
            this.xtbRevierPreis5.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis5.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis5.DigitsPredecimal = 2;
            this.xtbRevierPreis5.TabIndex = 24;
            // 
            // xtbRevierVon6
            // 
            this.xtbRevierVon6.Location = new System.Drawing.Point(10, 172);
            this.xtbRevierVon6.Name = "xtbRevierVon6";
            this.xtbRevierVon6.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon6.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon6.DigitsPredecimal = 9;
            this.xtbRevierVon6.TabIndex = 25;
            // 
            // ultraLabel22
            // 
            this.ultraLabel22.Location = new System.Drawing.Point(106, 175);
            this.ultraLabel22.Name = "ultraLabel22";
            this.ultraLabel22.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel22.Text = "bis";
            this.ultraLabel22.TabIndex = 26;
            // 
            // xtbRevierBis6
            // 
            this.xtbRevierBis6.Location = new System.Drawing.Point(140, 172);
            this.xtbRevierBis6.Name = "xtbRevierBis6";
            this.xtbRevierBis6.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis6.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis6.DigitsPredecimal = 9;
            this.xtbRevierBis6.TabIndex = 27;
            // 
            // ultraLabel21
            // 
            this.ultraLabel21.Location = new System.Drawing.Point(240, 175);
            this.ultraLabel21.Name = "ultraLabel21";
            this.ultraLabel21.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel21.Text = "Preisebene";
            this.ultraLabel21.TabIndex = 28;
            // 
            // xtbRevierPreis6
            // 
            this.xtbRevierPreis6.Location = new System.Drawing.Point(315, 172);
            this.xtbRevierPreis6.Name = "xtbRevierPreis6";
            this.xtbRevierPreis6.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis6.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis6.DigitsPredecimal = 2;
            this.xtbRevierPreis6.TabIndex = 29;
            // 
            // xtbRevierVon7
            // 
            this.xtbRevierVon7.Location = new System.Drawing.Point(10, 202);
            this.xtbRevierVon7.Name = "xtbRevierVon7";
            this.xtbRevierVon7.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon7.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon7.DigitsPredecimal = 9;
            this.xtbRevierVon7.TabIndex = 30;
            // 
            // ultraLabel24
            // 
            this.ultraLabel24.Location = new System.Drawing.Point(106, 205);
            this.ultraLabel24.Name = "ultraLabel24";
            this.ultraLabel24.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel24.Text = "bis";
            this.ultraLabel24.TabIndex = 31;
            // 
            // xtbRevierBis7
            // 
            this.xtbRevierBis7.Location = new System.Drawing.Point(140, 202);
            this.xtbRevierBis7.Name = "xtbRevierBis7";
            this.xtbRevierBis7.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis7.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis7.DigitsPredecimal = 9;
            this.xtbRevierBis7.TabIndex = 32;
            // 
            // ultraLabel23
            // 
            this.ultraLabel23.Location = new System.Drawing.Point(240, 205);
            this.ultraLabel23.Name = "ultraLabel23";
            this.ultraLabel23.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel23.Text = "Preisebene";
            this.ultraLabel23.TabIndex = 33;
            // 
            // xtbRevierPreis7
            // 
            this.xtbRevierPreis7.Location = new System.Drawing.Point(315, 202);
            this.xtbRevierPreis7.Name = "xtbRevierPreis7";
            this.xtbRevierPreis7.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis7.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis7.DigitsPredecimal = 2;
            this.xtbRevierPreis7.TabIndex = 34;
            // 
            // xtbRevierVon8
            // 
            this.xtbRevierVon8.Location = new System.Drawing.Point(10, 232);
            this.xtbRevierVon8.Name = "xtbRevierVon8";
            this.xtbRevierVon8.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon8.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon8.DigitsPredecimal = 9;
            this.xtbRevierVon8.TabIndex = 35;
            // 
            // ultraLabel26
            // 
            this.ultraLabel26.Location = new System.Drawing.Point(106, 235);
            this.ultraLabel26.Name = "ultraLabel26";
            this.ultraLabel26.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel26.Text = "bis";
            this.ultraLabel26.TabIndex = 36;
            // 
            // xtbRevierBis8
            // 
            this.xtbRevierBis8.Location = new System.Drawing.Point(140, 232);
            this.xtbRevierBis8.Name = "xtbRevierBis8";
            this.xtbRevierBis8.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis8.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis8.DigitsPredecimal = 9;
            this.xtbRevierBis8.TabIndex = 37;
            // 
            // ultraLabel25
            // 
            this.ultraLabel25.Location = new System.Drawing.Point(240, 235);
            this.ultraLabel25.Name = "ultraLabel25";
            this.ultraLabel25.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel25.Text = "Preisebene";
            this.ultraLabel25.TabIndex = 38;
            // 
            // xtbRevierPreis8
            // 
            this.xtbRevierPreis8.Location = new System.Drawing.Point(315, 232);
            this.xtbRevierPreis8.Name = "xtbRevierPreis8";
            this.xtbRevierPreis8.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis8.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis8.DigitsPredecimal = 2;
            this.xtbRevierPreis8.TabIndex = 39;
            // 
            // xtbRevierVon9
            // 
            this.xtbRevierVon9.Location = new System.Drawing.Point(10, 262);
            this.xtbRevierVon9.Name = "xtbRevierVon9";
            this.xtbRevierVon9.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierVon9.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierVon9.DigitsPredecimal = 9;
            this.xtbRevierVon9.TabIndex = 40;
            // 
            // ultraLabel28
            // 
            this.ultraLabel28.Location = new System.Drawing.Point(106, 265);
            this.ultraLabel28.Name = "ultraLabel28";
            this.ultraLabel28.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel28.Text = "bis";
            this.ultraLabel28.TabIndex = 41;
            // 
            // xtbRevierBis9
            // 
            this.xtbRevierBis9.Location = new System.Drawing.Point(140, 262);
            this.xtbRevierBis9.Name = "xtbRevierBis9";
            this.xtbRevierBis9.Size = new System.Drawing.Size(90, 20);
            this.xtbRevierBis9.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierBis9.DigitsPredecimal = 9;
            this.xtbRevierBis9.TabIndex = 42;
            // 
            // ultraLabel27
            // 
            this.ultraLabel27.Location = new System.Drawing.Point(240, 265);
            this.ultraLabel27.Name = "ultraLabel27";
            this.ultraLabel27.Size = new System.Drawing.Size(70, 20);
            this.ultraLabel27.Text = "Preisebene";
            this.ultraLabel27.TabIndex = 43;
            // 
            // xtbRevierPreis9
            // 
            this.xtbRevierPreis9.Location = new System.Drawing.Point(315, 262);
            this.xtbRevierPreis9.Name = "xtbRevierPreis9";
            this.xtbRevierPreis9.Size = new System.Drawing.Size(45, 20);
            this.xtbRevierPreis9.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbRevierPreis9.DigitsPredecimal = 2;
            this.xtbRevierPreis9.TabIndex = 44;
            // 
            // uGroupBoxIK
            // 
            this.uGroupBoxIK.Controls.Add(this.ucbKontoAlleKeines);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoBS);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoPE);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoEV);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoKU);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoAI);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoBR);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoSC);
            this.uGroupBoxIK.Controls.Add(this.ucbKontoVW);
            this.uGroupBoxIK.Location = new System.Drawing.Point(580, 314);
            this.uGroupBoxIK.Name = "uGroupBoxIK";
            this.uGroupBoxIK.Size = new System.Drawing.Size(375, 150);
            this.uGroupBoxIK.Text = "Interne Konten";
            this.uGroupBoxIK.TabIndex = 36;
            // 
            // ucbKontoAlleKeines
            // 
            this.ucbKontoAlleKeines.Location = new System.Drawing.Point(10, 22);
            this.ucbKontoAlleKeines.Name = "ucbKontoAlleKeines";
            this.ucbKontoAlleKeines.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoAlleKeines.Text = "Alle / keine";
            this.ucbKontoAlleKeines.TabIndex = 0;
            this.ucbKontoAlleKeines.CheckedChanged += new System.EventHandler(this.ucbKontoAlleKeines_CheckedChanged);
            // 
            // ucbKontoBS
            // 
            this.ucbKontoBS.Location = new System.Drawing.Point(10, 46);
            this.ucbKontoBS.Name = "ucbKontoBS";
            this.ucbKontoBS.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoBS.Text = "Besprechung";
            this.ucbKontoBS.TabIndex = 1;
            this.ucbKontoBS.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoPE
            // 
            this.ucbKontoPE.Location = new System.Drawing.Point(190, 46);
            this.ucbKontoPE.Name = "ucbKontoPE";
            this.ucbKontoPE.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoPE.Text = "Personal";
            this.ucbKontoPE.TabIndex = 2;
            this.ucbKontoPE.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoEV
            // 
            this.ucbKontoEV.Location = new System.Drawing.Point(10, 70);
            this.ucbKontoEV.Name = "ucbKontoEV";
            this.ucbKontoEV.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoEV.Text = "Eigenverbrauch";
            this.ucbKontoEV.TabIndex = 3;
            this.ucbKontoEV.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoKU
            // 
            this.ucbKontoKU.Location = new System.Drawing.Point(190, 70);
            this.ucbKontoKU.Name = "ucbKontoKU";
            this.ucbKontoKU.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoKU.Text = "Küche";
            this.ucbKontoKU.TabIndex = 4;
            this.ucbKontoKU.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoAI
            // 
            this.ucbKontoAI.Location = new System.Drawing.Point(10, 94);
            this.ucbKontoAI.Name = "ucbKontoAI";
            this.ucbKontoAI.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoAI.Text = "All inclusive";
            this.ucbKontoAI.TabIndex = 5;
            this.ucbKontoAI.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoBR
            // 
            this.ucbKontoBR.Location = new System.Drawing.Point(190, 94);
            this.ucbKontoBR.Name = "ucbKontoBR";
            this.ucbKontoBR.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoBR.Text = "Bruch";
            this.ucbKontoBR.TabIndex = 6;
            this.ucbKontoBR.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoSC
            // 
            this.ucbKontoSC.Location = new System.Drawing.Point(10, 118);
            this.ucbKontoSC.Name = "ucbKontoSC";
            this.ucbKontoSC.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoSC.Text = "Schwund";
            this.ucbKontoSC.TabIndex = 7;
            this.ucbKontoSC.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // ucbKontoVW
            // 
            this.ucbKontoVW.Location = new System.Drawing.Point(190, 118);
            this.ucbKontoVW.Name = "ucbKontoVW";
            this.ucbKontoVW.Size = new System.Drawing.Size(170, 20);
            this.ucbKontoVW.Text = "Verdorbene Waren";
            this.ucbKontoVW.TabIndex = 8;
            this.ucbKontoVW.CheckedChanged += new System.EventHandler(this.ucbKonto_CheckedChanged);
            // 
            // uGroupBoxSchankbediener
            // 
            this.uGroupBoxSchankbediener.Controls.Add(this.ultraLabel29);
            this.uGroupBoxSchankbediener.Controls.Add(this.tbSchankbediener);
            this.uGroupBoxSchankbediener.Location = new System.Drawing.Point(580, 472);
            this.uGroupBoxSchankbediener.Name = "uGroupBoxSchankbediener";
            this.uGroupBoxSchankbediener.Size = new System.Drawing.Size(375, 64);
            this.uGroupBoxSchankbediener.Text = "Zugeordnet auf Schankbediener";
            this.uGroupBoxSchankbediener.TabIndex = 37;
            // 
            // ultraLabel29
            // 
            this.ultraLabel29.Location = new System.Drawing.Point(10, 29);
            this.ultraLabel29.Name = "ultraLabel29";
            this.ultraLabel29.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel29.Text = "Kurzbez.";
            this.ultraLabel29.TabIndex = 0;
            // 
            // tbSchankbediener
            // 
            this.tbSchankbediener.Location = new System.Drawing.Point(130, 26);
            this.tbSchankbediener.Name = "tbSchankbediener";
            this.tbSchankbediener.Size = new System.Drawing.Size(60, 20);
            this.tbSchankbediener.MaxLength = 4;
            this.tbSchankbediener.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tbSchankbediener.TabIndex = 1;
            // 
            // uGroupBoxBerechtigungen
            // 
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRechnung);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbZwischenrechnung);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbMwStRechnung);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRgAendernAktuell);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRgAendernFrueherZA);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRgAusdruckAktuell);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRgAusdruckFrueher);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRgStornieren);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbRgAendernStornoSperren);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbTischUmbuchen);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbTischUmbuchenBon);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbZimmerBuchen);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbTischuebergabe);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbTischuebernahme);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbPGM);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbKartei);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbPreisaenderung);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ucbSchank);
            this.uGroupBoxBerechtigungen.Controls.Add(this.uceSchank);
            this.uGroupBoxBerechtigungen.Controls.Add(this.ultraLabel6);
            this.uGroupBoxBerechtigungen.Controls.Add(this.uOptionSetMinusmenge);
            this.uGroupBoxBerechtigungen.Location = new System.Drawing.Point(6, 6);
            this.uGroupBoxBerechtigungen.Name = "uGroupBoxBerechtigungen";
            this.uGroupBoxBerechtigungen.Size = new System.Drawing.Size(310, 540);
            this.uGroupBoxBerechtigungen.Text = "Berechtigungen";
            this.uGroupBoxBerechtigungen.TabIndex = 0;
            // 
            // ucbRechnung
            // 
            this.ucbRechnung.Location = new System.Drawing.Point(10, 22);
            this.ucbRechnung.Name = "ucbRechnung";
            this.ucbRechnung.Size = new System.Drawing.Size(290, 20);
            this.ucbRechnung.Text = "Rechnung";
            this.ucbRechnung.TabIndex = 0;
            // 
            // ucbZwischenrechnung
            // 
            this.ucbZwischenrechnung.Location = new System.Drawing.Point(10, 44);
            this.ucbZwischenrechnung.Name = "ucbZwischenrechnung";
            this.ucbZwischenrechnung.Size = new System.Drawing.Size(290, 20);
            this.ucbZwischenrechnung.Text = "Zwischenrechnung";
            this.ucbZwischenrechnung.TabIndex = 1;
            // 
            // ucbMwStRechnung
            // 
            this.ucbMwStRechnung.Location = new System.Drawing.Point(10, 66);
            this.ucbMwStRechnung.Name = "ucbMwStRechnung";
            this.ucbMwStRechnung.Size = new System.Drawing.Size(290, 20);
            this.ucbMwStRechnung.Text = "MwSt-Rechnung";
            this.ucbMwStRechnung.TabIndex = 2;
            // 
            // ucbRgAendernAktuell
            // 
            this.ucbRgAendernAktuell.Location = new System.Drawing.Point(10, 88);
            this.ucbRgAendernAktuell.Name = "ucbRgAendernAktuell";
            this.ucbRgAendernAktuell.Size = new System.Drawing.Size(290, 20);
            this.ucbRgAendernAktuell.Text = "Rechnung ändern (aktuell)";
            this.ucbRgAendernAktuell.TabIndex = 3;
            this.ucbRgAendernAktuell.CheckedChanged += new System.EventHandler(this.ucbRgAendernAktuell_CheckedChanged);
            // 
            // ucbRgAendernFrueherZA
            // 
            this.ucbRgAendernFrueherZA.Location = new System.Drawing.Point(10, 110);
            this.ucbRgAendernFrueherZA.Name = "ucbRgAendernFrueherZA";
            this.ucbRgAendernFrueherZA.Size = new System.Drawing.Size(290, 20);
            this.ucbRgAendernFrueherZA.Text = "Rechnung ändern (früher)";
            this.ucbRgAendernFrueherZA.TabIndex = 4;
            // 
            // ucbRgAusdruckAktuell
            // 
            this.ucbRgAusdruckAktuell.Location = new System.Drawing.Point(10, 132);
            this.ucbRgAusdruckAktuell.Name = "ucbRgAusdruckAktuell";
            this.ucbRgAusdruckAktuell.Size = new System.Drawing.Size(290, 20);
            this.ucbRgAusdruckAktuell.Text = "Rechnung ausgeben (aktuell)";
            this.ucbRgAusdruckAktuell.TabIndex = 5;
            // 
            // ucbRgAusdruckFrueher
            // 
            this.ucbRgAusdruckFrueher.Location = new System.Drawing.Point(10, 154);
            this.ucbRgAusdruckFrueher.Name = "ucbRgAusdruckFrueher";
            this.ucbRgAusdruckFrueher.Size = new System.Drawing.Size(290, 20);
            this.ucbRgAusdruckFrueher.Text = "Rechnung ausgeben (früher)";
            this.ucbRgAusdruckFrueher.TabIndex = 6;
            // 
            // ucbRgStornieren
            // 
            this.ucbRgStornieren.Location = new System.Drawing.Point(10, 176);
            this.ucbRgStornieren.Name = "ucbRgStornieren";
            this.ucbRgStornieren.Size = new System.Drawing.Size(290, 20);
            this.ucbRgStornieren.Text = "Rechnung stornieren";
            this.ucbRgStornieren.TabIndex = 7;
            this.ucbRgStornieren.CheckedChanged += new System.EventHandler(this.ucbRgStornieren_CheckedChanged);
            // 
            // ucbRgAendernStornoSperren
            // 
            this.ucbRgAendernStornoSperren.Location = new System.Drawing.Point(10, 198);
            this.ucbRgAendernStornoSperren.Name = "ucbRgAendernStornoSperren";
            this.ucbRgAendernStornoSperren.Size = new System.Drawing.Size(290, 20);
            this.ucbRgAendernStornoSperren.Text = "Storno / Umbuchen sperren";
            this.ucbRgAendernStornoSperren.TabIndex = 8;
            // 
            // ucbTischUmbuchen
            // 
            this.ucbTischUmbuchen.Location = new System.Drawing.Point(10, 220);
            this.ucbTischUmbuchen.Name = "ucbTischUmbuchen";
            this.ucbTischUmbuchen.Size = new System.Drawing.Size(290, 20);
            this.ucbTischUmbuchen.Text = "Tisch umbuchen";
            this.ucbTischUmbuchen.TabIndex = 9;
            this.ucbTischUmbuchen.CheckedChanged += new System.EventHandler(this.ucbTischUmbuchen_CheckedChanged);
            // 
            // ucbTischUmbuchenBon
            // 
            this.ucbTischUmbuchenBon.Location = new System.Drawing.Point(10, 242);
            this.ucbTischUmbuchenBon.Name = "ucbTischUmbuchenBon";
            this.ucbTischUmbuchenBon.Size = new System.Drawing.Size(290, 20);
            this.ucbTischUmbuchenBon.Text = "Tisch umbuchen mit Bon";
            this.ucbTischUmbuchenBon.TabIndex = 10;
            this.ucbTischUmbuchenBon.CheckedChanged += new System.EventHandler(this.ucbMitBon_CheckedChanged);
            // 
            // ucbZimmerBuchen
            // 
            this.ucbZimmerBuchen.Location = new System.Drawing.Point(10, 264);
            this.ucbZimmerBuchen.Name = "ucbZimmerBuchen";
            this.ucbZimmerBuchen.Size = new System.Drawing.Size(290, 20);
            this.ucbZimmerBuchen.Text = "Auf Zimmer buchen";
            this.ucbZimmerBuchen.TabIndex = 11;
            // 
            // ucbTischuebergabe
            // 
            this.ucbTischuebergabe.Location = new System.Drawing.Point(10, 286);
            this.ucbTischuebergabe.Name = "ucbTischuebergabe";
            this.ucbTischuebergabe.Size = new System.Drawing.Size(290, 20);
            this.ucbTischuebergabe.Text = "Tischübergabe";
            this.ucbTischuebergabe.TabIndex = 12;
            // 
            // ucbTischuebernahme
            // 
            this.ucbTischuebernahme.Location = new System.Drawing.Point(10, 308);
            this.ucbTischuebernahme.Name = "ucbTischuebernahme";
            this.ucbTischuebernahme.Size = new System.Drawing.Size(290, 20);
            this.ucbTischuebernahme.Text = "Tischübernahme";
            this.ucbTischuebernahme.TabIndex = 13;
            // 
            // ucbPGM
            // 
            this.ucbPGM.Location = new System.Drawing.Point(10, 330);
            this.ucbPGM.Name = "ucbPGM";
            this.ucbPGM.Size = new System.Drawing.Size(290, 20);
            this.ucbPGM.Text = "PGM";
            this.ucbPGM.TabIndex = 14;
            // 
            // ucbKartei
            // 
            this.ucbKartei.Location = new System.Drawing.Point(10, 352);
            this.ucbKartei.Name = "ucbKartei";
            this.ucbKartei.Size = new System.Drawing.Size(290, 20);
            this.ucbKartei.Text = "Kartei";
            this.ucbKartei.TabIndex = 15;
            // 
            // ucbPreisaenderung
            // 
            this.ucbPreisaenderung.Location = new System.Drawing.Point(10, 374);
            this.ucbPreisaenderung.Name = "ucbPreisaenderung";
            this.ucbPreisaenderung.Size = new System.Drawing.Size(290, 20);
            this.ucbPreisaenderung.Text = "Preisänderung";
            this.ucbPreisaenderung.TabIndex = 16;
            // 
            // ucbSchank
            // 
            this.ucbSchank.Location = new System.Drawing.Point(10, 396);
            this.ucbSchank.Name = "ucbSchank";
            this.ucbSchank.Size = new System.Drawing.Size(90, 20);
            this.ucbSchank.Text = "Schank";
            this.ucbSchank.TabIndex = 17;
            this.ucbSchank.CheckedChanged += new System.EventHandler(this.ucbSchank_CheckedChanged);
            // 
            // uceSchank
            // 
            this.uceSchank.Location = new System.Drawing.Point(110, 396);
            this.uceSchank.Name = "uceSchank";
            this.uceSchank.Size = new System.Drawing.Size(180, 21);
            this.uceSchank.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceSchank.Enabled = false;
            valueListItem13.DataValue = 0;
            valueListItem13.DisplayText = "ohne Tisch";
            valueListItem14.DataValue = 1;
            valueListItem14.DisplayText = "freie Tischwahl";
            valueListItem15.DataValue = 2;
            valueListItem15.DisplayText = "Tischzwang";
            this.uceSchank.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem13,
            valueListItem14,
            valueListItem15});
            this.uceSchank.TabIndex = 18;
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Location = new System.Drawing.Point(10, 429);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(110, 20);
            this.ultraLabel6.Text = "Minusmenge";
            this.ultraLabel6.TabIndex = 19;
            // 
            // uOptionSetMinusmenge
            // 
            this.uOptionSetMinusmenge.Location = new System.Drawing.Point(10, 450);
            this.uOptionSetMinusmenge.Name = "uOptionSetMinusmenge";
            this.uOptionSetMinusmenge.Size = new System.Drawing.Size(290, 80);
            valueListItem16.DataValue = 0;
            valueListItem16.DisplayText = "Minusmenge sperren";
            valueListItem17.DataValue = 1;
            valueListItem17.DisplayText = "Minusmenge erlauben";
            valueListItem18.DataValue = 2;
            valueListItem18.DisplayText = "Nur vorhandene Positionen stornieren";
            this.uOptionSetMinusmenge.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem16,
            valueListItem17,
            valueListItem18});
            this.uOptionSetMinusmenge.TabIndex = 20;
            // 
            // uGroupBoxDiverses
            // 
            this.uGroupBoxDiverses.Controls.Add(this.ucbSofortkorrektur);
            this.uGroupBoxDiverses.Controls.Add(this.ucbKartenwechsel);
            this.uGroupBoxDiverses.Controls.Add(this.ucbTerminaljournal);
            this.uGroupBoxDiverses.Controls.Add(this.ucbMaison);
            this.uGroupBoxDiverses.Controls.Add(this.ucbNurEigeneTische);
            this.uGroupBoxDiverses.Controls.Add(this.ucbAlleTischeAbrechnen);
            this.uGroupBoxDiverses.Controls.Add(this.ucbSammeltischBuchen);
            this.uGroupBoxDiverses.Controls.Add(this.ucbSammeltischAbrechnen);
            this.uGroupBoxDiverses.Controls.Add(this.ucbSB_ZW_Bon);
            this.uGroupBoxDiverses.Controls.Add(this.ucbOffeneTischeDrucken);
            this.uGroupBoxDiverses.Controls.Add(this.ucbAdressUebersicht);
            this.uGroupBoxDiverses.Controls.Add(this.ucbUmsatzabfrage);
            this.uGroupBoxDiverses.Controls.Add(this.ucbAnzahlung);
            this.uGroupBoxDiverses.Controls.Add(this.ucbMenubestellung);
            this.uGroupBoxDiverses.Controls.Add(this.ucbZeiterfassung);
            this.uGroupBoxDiverses.Controls.Add(this.ucbUebungBondruck);
            this.uGroupBoxDiverses.Location = new System.Drawing.Point(326, 6);
            this.uGroupBoxDiverses.Name = "uGroupBoxDiverses";
            this.uGroupBoxDiverses.Size = new System.Drawing.Size(310, 400);
            this.uGroupBoxDiverses.Text = "Diverses";
            this.uGroupBoxDiverses.TabIndex = 1;
            // 
            // ucbSofortkorrektur
            // 
            this.ucbSofortkorrektur.Location = new System.Drawing.Point(10, 22);
            this.ucbSofortkorrektur.Name = "ucbSofortkorrektur";
            this.ucbSofortkorrektur.Size = new System.Drawing.Size(290, 20);
            this.ucbSofortkorrektur.Text = "Sofortkorrektur";
            this.ucbSofortkorrektur.TabIndex = 0;
            // 
            // ucbKartenwechsel
            // 
            this.ucbKartenwechsel.Location = new System.Drawing.Point(10, 44);
            this.ucbKartenwechsel.Name = "ucbKartenwechsel";
            this.ucbKartenwechsel.Size = new System.Drawing.Size(290, 20);
            this.ucbKartenwechsel.Text = "Kartenwechsel";
            this.ucbKartenwechsel.TabIndex = 1;
            // 
            // ucbTerminaljournal
            // 
            this.ucbTerminaljournal.Location = new System.Drawing.Point(10, 66);
            this.ucbTerminaljournal.Name = "ucbTerminaljournal";
            this.ucbTerminaljournal.Size = new System.Drawing.Size(290, 20);
            this.ucbTerminaljournal.Text = "Terminaljournal drucken";
            this.ucbTerminaljournal.TabIndex = 2;
            // 
            // ucbMaison
            // 
            this.ucbMaison.Location = new System.Drawing.Point(10, 88);
            this.ucbMaison.Name = "ucbMaison";
            this.ucbMaison.Size = new System.Drawing.Size(290, 20);
            this.ucbMaison.Text = "Maison";
            this.ucbMaison.TabIndex = 3;
            // 
            // ucbNurEigeneTische
            // 
            this.ucbNurEigeneTische.Location = new System.Drawing.Point(10, 110);
            this.ucbNurEigeneTische.Name = "ucbNurEigeneTische";
            this.ucbNurEigeneTische.Size = new System.Drawing.Size(290, 20);
            this.ucbNurEigeneTische.Text = "Nur eigene Tische";
            this.ucbNurEigeneTische.TabIndex = 4;
            // 
            // ucbAlleTischeAbrechnen
            // 
            this.ucbAlleTischeAbrechnen.Location = new System.Drawing.Point(10, 132);
            this.ucbAlleTischeAbrechnen.Name = "ucbAlleTischeAbrechnen";
            this.ucbAlleTischeAbrechnen.Size = new System.Drawing.Size(290, 20);
            this.ucbAlleTischeAbrechnen.Text = "Alle Tische abrechnen";
            this.ucbAlleTischeAbrechnen.TabIndex = 5;
            // 
            // ucbSammeltischBuchen
            // 
            this.ucbSammeltischBuchen.Location = new System.Drawing.Point(10, 154);
            this.ucbSammeltischBuchen.Name = "ucbSammeltischBuchen";
            this.ucbSammeltischBuchen.Size = new System.Drawing.Size(290, 20);
            this.ucbSammeltischBuchen.Text = "Auf Sammeltisch buchen";
            this.ucbSammeltischBuchen.TabIndex = 6;
            // 
            // ucbSammeltischAbrechnen
            // 
            this.ucbSammeltischAbrechnen.Location = new System.Drawing.Point(10, 176);
            this.ucbSammeltischAbrechnen.Name = "ucbSammeltischAbrechnen";
            this.ucbSammeltischAbrechnen.Size = new System.Drawing.Size(290, 20);
            this.ucbSammeltischAbrechnen.Text = "Sammeltisch abrechnen";
            this.ucbSammeltischAbrechnen.TabIndex = 7;
            // 
            // ucbSB_ZW_Bon
            // 
            this.ucbSB_ZW_Bon.Location = new System.Drawing.Point(10, 198);
            this.ucbSB_ZW_Bon.Name = "ucbSB_ZW_Bon";
            this.ucbSB_ZW_Bon.Size = new System.Drawing.Size(290, 20);
            this.ucbSB_ZW_Bon.Text = "SB mit Zwischenbon";
            this.ucbSB_ZW_Bon.TabIndex = 8;
            // 
            // ucbOffeneTischeDrucken
            // 
            this.ucbOffeneTischeDrucken.Location = new System.Drawing.Point(10, 220);
            this.ucbOffeneTischeDrucken.Name = "ucbOffeneTischeDrucken";
            this.ucbOffeneTischeDrucken.Size = new System.Drawing.Size(290, 20);
            this.ucbOffeneTischeDrucken.Text = "Bed.-Abr.: belegte Tische drucken";
            this.ucbOffeneTischeDrucken.TabIndex = 9;
            // 
            // ucbAdressUebersicht
            // 
            this.ucbAdressUebersicht.Location = new System.Drawing.Point(10, 242);
            this.ucbAdressUebersicht.Name = "ucbAdressUebersicht";
            this.ucbAdressUebersicht.Size = new System.Drawing.Size(290, 20);
            this.ucbAdressUebersicht.Text = "Adresseingabe Übersicht";
            this.ucbAdressUebersicht.TabIndex = 10;
            // 
            // ucbUmsatzabfrage
            // 
            this.ucbUmsatzabfrage.Location = new System.Drawing.Point(10, 264);
            this.ucbUmsatzabfrage.Name = "ucbUmsatzabfrage";
            this.ucbUmsatzabfrage.Size = new System.Drawing.Size(290, 20);
            this.ucbUmsatzabfrage.Text = "Umsatzabfrage";
            this.ucbUmsatzabfrage.TabIndex = 11;
            // 
            // ucbAnzahlung
            // 
            this.ucbAnzahlung.Location = new System.Drawing.Point(10, 286);
            this.ucbAnzahlung.Name = "ucbAnzahlung";
            this.ucbAnzahlung.Size = new System.Drawing.Size(290, 20);
            this.ucbAnzahlung.Text = "Anzahlung";
            this.ucbAnzahlung.TabIndex = 12;
            // 
            // ucbMenubestellung
            // 
            this.ucbMenubestellung.Location = new System.Drawing.Point(10, 308);
            this.ucbMenubestellung.Name = "ucbMenubestellung";
            this.ucbMenubestellung.Size = new System.Drawing.Size(290, 20);
            this.ucbMenubestellung.Text = "Menübestellung";
            this.ucbMenubestellung.TabIndex = 13;
            // 
            // ucbZeiterfassung
            // 
            this.ucbZeiterfassung.Location = new System.Drawing.Point(10, 330);
            this.ucbZeiterfassung.Name = "ucbZeiterfassung";
            this.ucbZeiterfassung.Size = new System.Drawing.Size(290, 20);
            this.ucbZeiterfassung.Text = "Zeiterfassung";
            this.ucbZeiterfassung.TabIndex = 14;
            // 
            // ucbUebungBondruck
            // 
            this.ucbUebungBondruck.Location = new System.Drawing.Point(10, 352);
            this.ucbUebungBondruck.Name = "ucbUebungBondruck";
            this.ucbUebungBondruck.Size = new System.Drawing.Size(290, 20);
            this.ucbUebungBondruck.Text = "Bondruck als Übungsbediener";
            this.ucbUebungBondruck.TabIndex = 15;
            // 
            // uGroupBoxChip
            // 
            this.uGroupBoxChip.Controls.Add(this.ucbChipAufwerten);
            this.uGroupBoxChip.Controls.Add(this.ucbChipLoeschen);
            this.uGroupBoxChip.Controls.Add(this.ucbChipNeu);
            this.uGroupBoxChip.Location = new System.Drawing.Point(326, 414);
            this.uGroupBoxChip.Name = "uGroupBoxChip";
            this.uGroupBoxChip.Size = new System.Drawing.Size(310, 96);
            this.uGroupBoxChip.Text = "Chip";
            this.uGroupBoxChip.TabIndex = 2;
            // 
            // ucbChipAufwerten
            // 
            this.ucbChipAufwerten.Location = new System.Drawing.Point(10, 22);
            this.ucbChipAufwerten.Name = "ucbChipAufwerten";
            this.ucbChipAufwerten.Size = new System.Drawing.Size(290, 20);
            this.ucbChipAufwerten.Text = "Chip aufwerten";
            this.ucbChipAufwerten.TabIndex = 0;
            // 
            // ucbChipLoeschen
            // 
            this.ucbChipLoeschen.Location = new System.Drawing.Point(10, 44);
            this.ucbChipLoeschen.Name = "ucbChipLoeschen";
            this.ucbChipLoeschen.Size = new System.Drawing.Size(290, 20);
            this.ucbChipLoeschen.Text = "Chip löschen";
            this.ucbChipLoeschen.TabIndex = 1;
            // 
            // ucbChipNeu
            // 
            this.ucbChipNeu.Location = new System.Drawing.Point(10, 66);
            this.ucbChipNeu.Name = "ucbChipNeu";
            this.ucbChipNeu.Size = new System.Drawing.Size(290, 20);
            this.ucbChipNeu.Text = "Chip ändern";
            this.ucbChipNeu.TabIndex = 2;
            // 
            // uGroupBoxTischplan
            // 
            this.uGroupBoxTischplan.Controls.Add(this.ucbTischVerschieben);
            this.uGroupBoxTischplan.Controls.Add(this.ucbTischgestaltung);
            this.uGroupBoxTischplan.Controls.Add(this.ucbRaumgestaltung);
            this.uGroupBoxTischplan.Controls.Add(this.ucbMitZiStarten);
            this.uGroupBoxTischplan.Controls.Add(this.ucbMitBelTiStarten);
            this.uGroupBoxTischplan.Controls.Add(this.ucbStammgaeste);
            this.uGroupBoxTischplan.Controls.Add(this.ucbZimmerzuordnung);
            this.uGroupBoxTischplan.Controls.Add(this.ucbTischplanDrucken);
            this.uGroupBoxTischplan.Controls.Add(this.ucbTischreservierung);
            this.uGroupBoxTischplan.Controls.Add(this.ultraLabel37);
            this.uGroupBoxTischplan.Controls.Add(this.uceRaeume);
            this.uGroupBoxTischplan.Location = new System.Drawing.Point(646, 6);
            this.uGroupBoxTischplan.Name = "uGroupBoxTischplan";
            this.uGroupBoxTischplan.Size = new System.Drawing.Size(310, 270);
            this.uGroupBoxTischplan.Text = "Tischplan";
            this.uGroupBoxTischplan.TabIndex = 3;
            // 
            // ucbTischVerschieben
            // 
            this.ucbTischVerschieben.Location = new System.Drawing.Point(10, 22);
            this.ucbTischVerschieben.Name = "ucbTischVerschieben";
            this.ucbTischVerschieben.Size = new System.Drawing.Size(290, 20);
            this.ucbTischVerschieben.Text = "Tisch verschieben";
            this.ucbTischVerschieben.TabIndex = 0;
            // 
            // ucbTischgestaltung
            // 
            this.ucbTischgestaltung.Location = new System.Drawing.Point(10, 44);
            this.ucbTischgestaltung.Name = "ucbTischgestaltung";
            this.ucbTischgestaltung.Size = new System.Drawing.Size(290, 20);
            this.ucbTischgestaltung.Text = "Tischgestaltung";
            this.ucbTischgestaltung.TabIndex = 1;
            // 
            // ucbRaumgestaltung
            // 
            this.ucbRaumgestaltung.Location = new System.Drawing.Point(10, 66);
            this.ucbRaumgestaltung.Name = "ucbRaumgestaltung";
            this.ucbRaumgestaltung.Size = new System.Drawing.Size(290, 20);
            this.ucbRaumgestaltung.Text = "Raumgestaltung";
            this.ucbRaumgestaltung.TabIndex = 2;
            // 
            // ucbMitZiStarten
            // 
            this.ucbMitZiStarten.Location = new System.Drawing.Point(10, 88);
            this.ucbMitZiStarten.Name = "ucbMitZiStarten";
            this.ucbMitZiStarten.Size = new System.Drawing.Size(290, 20);
            this.ucbMitZiStarten.Text = "Mit Zimmern starten";
            this.ucbMitZiStarten.TabIndex = 3;
            this.ucbMitZiStarten.CheckedChanged += new System.EventHandler(this.ucbMitZiStarten_CheckedChanged);
            // 
            // ucbMitBelTiStarten
            // 
            this.ucbMitBelTiStarten.Location = new System.Drawing.Point(10, 110);
            this.ucbMitBelTiStarten.Name = "ucbMitBelTiStarten";
            this.ucbMitBelTiStarten.Size = new System.Drawing.Size(290, 20);
            this.ucbMitBelTiStarten.Text = "Mit belegten Tischen starten";
            this.ucbMitBelTiStarten.TabIndex = 4;
            this.ucbMitBelTiStarten.CheckedChanged += new System.EventHandler(this.ucbMitBelTiStarten_CheckedChanged);
            // 
            // ucbStammgaeste
            // 
            this.ucbStammgaeste.Location = new System.Drawing.Point(10, 132);
            this.ucbStammgaeste.Name = "ucbStammgaeste";
            this.ucbStammgaeste.Size = new System.Drawing.Size(290, 20);
            this.ucbStammgaeste.Text = "Stammgäste anzeigen";
            this.ucbStammgaeste.TabIndex = 5;
            // 
            // ucbZimmerzuordnung
            // 
            this.ucbZimmerzuordnung.Location = new System.Drawing.Point(10, 154);
            this.ucbZimmerzuordnung.Name = "ucbZimmerzuordnung";
            this.ucbZimmerzuordnung.Size = new System.Drawing.Size(290, 20);
            this.ucbZimmerzuordnung.Text = "Zugeordnete Zimmer anzeigen";
            this.ucbZimmerzuordnung.TabIndex = 6;
            // 
            // ucbTischplanDrucken
            // 
            this.ucbTischplanDrucken.Location = new System.Drawing.Point(10, 176);
            this.ucbTischplanDrucken.Name = "ucbTischplanDrucken";
            this.ucbTischplanDrucken.Size = new System.Drawing.Size(290, 20);
            this.ucbTischplanDrucken.Text = "Tischplan drucken";
            this.ucbTischplanDrucken.TabIndex = 7;
            // 
            // ucbTischreservierung
            // 
            this.ucbTischreservierung.Location = new System.Drawing.Point(10, 198);
            this.ucbTischreservierung.Name = "ucbTischreservierung";
            this.ucbTischreservierung.Size = new System.Drawing.Size(290, 20);
            this.ucbTischreservierung.Text = "Tischreservierung";
            this.ucbTischreservierung.TabIndex = 8;
            // 
            // ultraLabel37
            // 
            this.ultraLabel37.Location = new System.Drawing.Point(10, 227);
            this.ultraLabel37.Name = "ultraLabel37";
            this.ultraLabel37.Size = new System.Drawing.Size(90, 20);
            this.ultraLabel37.Text = "Vorgaberaum";
            this.ultraLabel37.TabIndex = 9;
            // 
            // uceRaeume
            // 
            this.uceRaeume.Location = new System.Drawing.Point(110, 224);
            this.uceRaeume.Name = "uceRaeume";
            this.uceRaeume.Size = new System.Drawing.Size(180, 21);
            this.uceRaeume.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceRaeume.TabIndex = 10;
            // 
            // uGroupBoxLager
            // 
            this.uGroupBoxLager.Controls.Add(this.ucbLagerfassung);
            this.uGroupBoxLager.Controls.Add(this.ucbWareneingang);
            this.uGroupBoxLager.Controls.Add(this.ucbIstbestand);
            this.uGroupBoxLager.Controls.Add(this.ucbFassungAufHL);
            this.uGroupBoxLager.Controls.Add(this.ucbLagerNichtVeraendern);
            this.uGroupBoxLager.Controls.Add(this.ucbLagerUmbuchen);
            this.uGroupBoxLager.Controls.Add(this.ucbLagerUmbuchenVorgabe);
            this.uGroupBoxLager.Controls.Add(this.ultraLabel30);
            this.uGroupBoxLager.Controls.Add(this.xtbLagerUmbuchenVon);
            this.uGroupBoxLager.Controls.Add(this.ultraLabel31);
            this.uGroupBoxLager.Controls.Add(this.xtbLagerUmbuchenNach);
            this.uGroupBoxLager.Location = new System.Drawing.Point(646, 284);
            this.uGroupBoxLager.Name = "uGroupBoxLager";
            this.uGroupBoxLager.Size = new System.Drawing.Size(310, 226);
            this.uGroupBoxLager.Text = "Lager";
            this.uGroupBoxLager.TabIndex = 4;
            // 
            // ucbLagerfassung
            // 
            this.ucbLagerfassung.Location = new System.Drawing.Point(10, 22);
            this.ucbLagerfassung.Name = "ucbLagerfassung";
            this.ucbLagerfassung.Size = new System.Drawing.Size(290, 20);
            this.ucbLagerfassung.Text = "Fassung";
            this.ucbLagerfassung.TabIndex = 0;
            // 
            // ucbWareneingang
            // 
            this.ucbWareneingang.Location = new System.Drawing.Point(10, 44);
            this.ucbWareneingang.Name = "ucbWareneingang";
            this.ucbWareneingang.Size = new System.Drawing.Size(290, 20);
            this.ucbWareneingang.Text = "Wareneingang";
            this.ucbWareneingang.TabIndex = 1;
            // 
            // ucbIstbestand
            // 
            this.ucbIstbestand.Location = new System.Drawing.Point(10, 66);
            this.ucbIstbestand.Name = "ucbIstbestand";
            this.ucbIstbestand.Size = new System.Drawing.Size(290, 20);
            this.ucbIstbestand.Text = "Istbestand eingeben";
            this.ucbIstbestand.TabIndex = 2;
            // 
            // ucbFassungAufHL
            // 
            this.ucbFassungAufHL.Location = new System.Drawing.Point(10, 88);
            this.ucbFassungAufHL.Name = "ucbFassungAufHL";
            this.ucbFassungAufHL.Size = new System.Drawing.Size(290, 20);
            this.ucbFassungAufHL.Text = "Fassung auf Hauptlager";
            this.ucbFassungAufHL.TabIndex = 3;
            // 
            // ucbLagerNichtVeraendern
            // 
            this.ucbLagerNichtVeraendern.Location = new System.Drawing.Point(10, 110);
            this.ucbLagerNichtVeraendern.Name = "ucbLagerNichtVeraendern";
            this.ucbLagerNichtVeraendern.Size = new System.Drawing.Size(290, 20);
            this.ucbLagerNichtVeraendern.Text = "Lagerbestand nicht verändern";
            this.ucbLagerNichtVeraendern.TabIndex = 4;
            // 
            // ucbLagerUmbuchen
            // 
            this.ucbLagerUmbuchen.Location = new System.Drawing.Point(10, 132);
            this.ucbLagerUmbuchen.Name = "ucbLagerUmbuchen";
            this.ucbLagerUmbuchen.Size = new System.Drawing.Size(290, 20);
            this.ucbLagerUmbuchen.Text = "Lager umbuchen";
            this.ucbLagerUmbuchen.TabIndex = 5;
            this.ucbLagerUmbuchen.CheckedChanged += new System.EventHandler(this.ucbLagerUmbuchen_CheckedChanged);
            // 
            // ucbLagerUmbuchenVorgabe
            // 
            this.ucbLagerUmbuchenVorgabe.Location = new System.Drawing.Point(10, 154);
            this.ucbLagerUmbuchenVorgabe.Name = "ucbLagerUmbuchenVorgabe";
            this.ucbLagerUmbuchenVorgabe.Size = new System.Drawing.Size(290, 20);
            this.ucbLagerUmbuchenVorgabe.Text = "Vorgabe Lagerumbuchung";
            this.ucbLagerUmbuchenVorgabe.TabIndex = 6;
            this.ucbLagerUmbuchenVorgabe.CheckedChanged += new System.EventHandler(this.ucbLagerUmbuchenVorgabe_CheckedChanged);
            // 
            // ultraLabel30
            // 
            this.ultraLabel30.Location = new System.Drawing.Point(10, 181);
            this.ultraLabel30.Name = "ultraLabel30";
            this.ultraLabel30.Size = new System.Drawing.Size(60, 20);
            this.ultraLabel30.Text = "von Lager";
            this.ultraLabel30.TabIndex = 7;
            // 
            // xtbLagerUmbuchenVon
            // 
            this.xtbLagerUmbuchenVon.Location = new System.Drawing.Point(75, 178);
            this.xtbLagerUmbuchenVon.Name = "xtbLagerUmbuchenVon";
            this.xtbLagerUmbuchenVon.Size = new System.Drawing.Size(50, 20);
            this.xtbLagerUmbuchenVon.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbLagerUmbuchenVon.DigitsPredecimal = 3;
            this.xtbLagerUmbuchenVon.ShowGroupSeparator = false;
            this.xtbLagerUmbuchenVon.Enabled = false;
            this.xtbLagerUmbuchenVon.TabIndex = 8;
            // 
            // ultraLabel31
            // 
            this.ultraLabel31.Location = new System.Drawing.Point(150, 181);
            this.ultraLabel31.Name = "ultraLabel31";
            this.ultraLabel31.Size = new System.Drawing.Size(65, 20);
            this.ultraLabel31.Text = "nach Lager";
            this.ultraLabel31.TabIndex = 9;
            // 
            // xtbLagerUmbuchenNach
            // 
            this.xtbLagerUmbuchenNach.Location = new System.Drawing.Point(220, 178);
            this.xtbLagerUmbuchenNach.Name = "xtbLagerUmbuchenNach";
            this.xtbLagerUmbuchenNach.Size = new System.Drawing.Size(50, 20);
            this.xtbLagerUmbuchenNach.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbLagerUmbuchenNach.DigitsPredecimal = 3;
            this.xtbLagerUmbuchenNach.ShowGroupSeparator = false;
            this.xtbLagerUmbuchenNach.Enabled = false;
            this.xtbLagerUmbuchenNach.TabIndex = 10;
            // 
            // formKABDSQLdetails
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1000, 694);
            this.Controls.Add(this.lblBediener);
            this.Controls.Add(this.ultraTabControl1);
            this.Controls.Add(this.ubtnZurueck);
            this.Controls.Add(this.ubtnVor);
            this.Controls.Add(this.ubtnNeu);
            this.Controls.Add(this.uBtnSpeichern);
            this.Controls.Add(this.uBtnSchliessen);
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(1016, 732);
            this.Name = "formKABDSQLdetails";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Bediener";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formKABDSQLdetails_FormClosing);
            this.Load += new System.EventHandler(this.formKABDSQLdetails_Load);
            this.Shown += new System.EventHandler(this.formKABDSQLdetails_Shown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.formKABDSQLdetails_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uComboEditorLager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceKarte)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxBedienerFuer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uOptionSetBedienerFuer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxRabatte)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uOptionSetRabatte)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxRevier)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxIK)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxSchankbediener)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxBerechtigungen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceSchank)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uOptionSetMinusmenge)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxDiverses)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxChip)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxTischplan)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceRaeume)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uGroupBoxLager)).EndInit();
            this.uGroupBoxLager.ResumeLayout(false);
            this.uGroupBoxLager.PerformLayout();
            this.uGroupBoxTischplan.ResumeLayout(false);
            this.uGroupBoxTischplan.PerformLayout();
            this.uGroupBoxChip.ResumeLayout(false);
            this.uGroupBoxChip.PerformLayout();
            this.uGroupBoxDiverses.ResumeLayout(false);
            this.uGroupBoxDiverses.PerformLayout();
            this.uGroupBoxBerechtigungen.ResumeLayout(false);
            this.uGroupBoxBerechtigungen.PerformLayout();
            this.uGroupBoxSchankbediener.ResumeLayout(false);
            this.uGroupBoxSchankbediener.PerformLayout();
            this.uGroupBoxIK.ResumeLayout(false);
            this.uGroupBoxIK.PerformLayout();
            this.uGroupBoxRevier.ResumeLayout(false);
            this.uGroupBoxRevier.PerformLayout();
            this.uGroupBoxRabatte.ResumeLayout(false);
            this.uGroupBoxRabatte.PerformLayout();
            this.uGroupBoxBedienerFuer.ResumeLayout(false);
            this.uGroupBoxBedienerFuer.PerformLayout();
            this.ultraTabPageControl2.ResumeLayout(false);
            this.ultraTabPageControl2.PerformLayout();
            this.ultraTabPageControl1.ResumeLayout(false);
            this.ultraTabPageControl1.PerformLayout();
            this.ultraTabControl1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        // Beschriftung der Arbeitsplatz-Auswahl (die übrigen Steuerelemente sind in formKABDSQLdetails.cs deklariert)
        private Infragistics.Win.Misc.UltraLabel ultraLabel39;
    }
}
