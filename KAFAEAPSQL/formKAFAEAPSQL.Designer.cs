namespace KAFAEAPSQL
{
    partial class formKAFAEAPSQL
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
            this.ultraTabControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabPageControlDiv = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControlBon = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControlTisch = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControlForm = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControlTransfer = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.lblWSNR = new System.Windows.Forms.Label();
            this.xtbWSNR = new XTextBox.XTextBox();
            this.lblWS_Name = new System.Windows.Forms.Label();
            this.tbWS_Name = new System.Windows.Forms.TextBox();
            this.groupBoxDivArt = new System.Windows.Forms.GroupBox();
            this.rbDivBueroplatz = new System.Windows.Forms.RadioButton();
            this.rbDivKassenplatz = new System.Windows.Forms.RadioButton();
            this.rbDivOM = new System.Windows.Forms.RadioButton();
            this.rbDivPocketPC = new System.Windows.Forms.RadioButton();
            this.rbDivLiveMonitor = new System.Windows.Forms.RadioButton();
            this.rbDivSPh = new System.Windows.Forms.RadioButton();
            this.lblDivBetriebe = new System.Windows.Forms.Label();
            this.uceDivBetriebe = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDivBed = new System.Windows.Forms.Label();
            this.uceDivBed = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ucbDivVollbild = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivPwVorg = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblDivPwVorg = new System.Windows.Forms.Label();
            this.xtbDivPwVorg = new XTextBox.XTextBox();
            this.ucbDivAltTab = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivHauptmaske = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivProgstartBonier = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.groupBoxDivOM = new System.Windows.Forms.GroupBox();
            this.rbDivOM_DonMax = new System.Windows.Forms.RadioButton();
            this.rbDivOM_Sol = new System.Windows.Forms.RadioButton();
            this.lblDivOM_COM = new System.Windows.Forms.Label();
            this.ucbDivOM_COM = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDivOM_IniNr = new System.Windows.Forms.Label();
            this.xtbDivOM_IniNr = new XTextBox.XTextBox();
            this.lblDivOM_Code = new System.Windows.Forms.Label();
            this.xtbDivOM_Code = new XTextBox.XTextBox();
            this.ucbDivOM_RgAnzVor = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivOM_RgAnzNach = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivOM_RgFormMerken = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivOM_RgAnzeigen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivOM_ZI_SortZI = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivOM_ZI_SortName = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.groupBoxDivLager = new System.Windows.Forms.GroupBox();
            this.rbDivLagerBed = new System.Windows.Forms.RadioButton();
            this.rbDivLagerNr = new System.Windows.Forms.RadioButton();
            this.lblDivLager = new System.Windows.Forms.Label();
            this.uceDivLager = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDivLagerRezeptur = new System.Windows.Forms.Label();
            this.uceDivLagerRezeptur = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDivKarte = new System.Windows.Forms.Label();
            this.uceDivKarte = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDivKarteMenu = new System.Windows.Forms.Label();
            this.uceDivKarteMenu = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDivKarteLager = new System.Windows.Forms.Label();
            this.uceDivKarteLager = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ucbDivGrafikKraeftigeFarben = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivGrafikButtonsOhneFarbverlauf = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivSB_Loesung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbShutdown = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbShutdownRestart = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.groupBoxDivNachBon = new System.Windows.Forms.GroupBox();
            this.rbDivNachBonBedEing = new System.Windows.Forms.RadioButton();
            this.rbDivNachBonTischEing = new System.Windows.Forms.RadioButton();
            this.groupBoxDivBonSort = new System.Windows.Forms.GroupBox();
            this.rbDivBonSortEingabe = new System.Windows.Forms.RadioButton();
            this.rbDivBonSortKZ = new System.Windows.Forms.RadioButton();
            this.ucbDivBonSortButtonGang = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.groupBoxDivRgSort = new System.Windows.Forms.GroupBox();
            this.rbDivRgSortEingabe = new System.Windows.Forms.RadioButton();
            this.rbDivRgSortKZ = new System.Windows.Forms.RadioButton();
            this.rbDivRgSortWG = new System.Windows.Forms.RadioButton();
            this.ucbDivBonSofortVerb = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRetrUeberspr = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDiv_Bonierzeilen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDiv_SammelnArtikelPreis0loeschen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDiv_SammelnBeilPreis0loeschen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDiv_KarteMerken = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDiv_Lock = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivBonZeilenGross = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRabatt = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRgDruckVerpfl = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRgDruckKein = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRgDruckFrage = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRgDruckFrageDuplikat = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRgReKorrStornoRg = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivRgProArtikel = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblBedButtons = new System.Windows.Forms.Label();
            this.xtbBedButtons = new XTextBox.XTextBox();
            this.ucbBedButtonsAbmelden = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivTiGrStatistik = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbPLZ = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivLogBonier = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDivBedAbrPW2 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMixAndMatch = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblMixAndMatchVariante = new System.Windows.Forms.Label();
            this.xtbMixAndMatchVariante = new XTextBox.XTextBox();
            this.ucbZimmerbuchen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbAltersabfrage = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbQuickScan = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.groupBoxTischAnsicht = new System.Windows.Forms.GroupBox();
            this.rbTischUebersicht = new System.Windows.Forms.RadioButton();
            this.rbTischPlan = new System.Windows.Forms.RadioButton();
            this.ucbTischZiPlan = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTischVorgabe = new System.Windows.Forms.Label();
            this.xtbTischVorgabe = new XTextBox.XTextBox();
            this.lblTischRaeume = new System.Windows.Forms.Label();
            this.uComboEditorTischRaeume = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ucbTischEingUeberspr = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischGleichZimmer = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischZuordnTiZi = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischZuordnZiTi = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTischGleichZimmerTischeingabe = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTischFarbAend = new System.Windows.Forms.Label();
            this.xtbTischFarbAend = new XTextBox.XTextBox();
            this.lblTischVerlassenMin = new System.Windows.Forms.Label();
            this.xtbTischVerlassenMin = new XTextBox.XTextBox();
            this.ucbTischAutomLoeschen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTischBedAbmeldenMin = new System.Windows.Forms.Label();
            this.xtbTischBedAbmeldenMin = new XTextBox.XTextBox();
            this.lblTischAusnahmen = new System.Windows.Forms.Label();
            this.xtbTischAusnahmeVon1 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeBis1 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeVon2 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeBis2 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeVon3 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeBis3 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeVon4 = new XTextBox.XTextBox();
            this.xtbTischAusnahmeBis4 = new XTextBox.XTextBox();
            this.lblTischErlaubteRaeume = new System.Windows.Forms.Label();
            this.ulvTischRaeume = new Infragistics.Win.UltraWinListView.UltraListView();
            this.lblTischErlaubteTiGruppen = new System.Windows.Forms.Label();
            this.ulvTischTiGruppen = new Infragistics.Win.UltraWinListView.UltraListView();
            this.ucbFormZwRgMgKZ = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFormKommAufBon = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFormBonStErl = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFormBonStErlNurChef = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFormKDispNurGang1sofort = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFormTgBez = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbFormA4 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblFormLetzteOfflKop = new System.Windows.Forms.Label();
            this.udtFormLetzteOfflKop = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.lblFormPfadCrw = new System.Windows.Forms.Label();
            this.tbFormPfadCrw = new System.Windows.Forms.TextBox();
            this.lblFormBonsParken1 = new System.Windows.Forms.Label();
            this.tbFormBonsParken1 = new System.Windows.Forms.TextBox();
            this.lblFormBonsParkenBez1 = new System.Windows.Forms.Label();
            this.tbFormBonsParkenBez1 = new System.Windows.Forms.TextBox();
            this.lblFormBonsParken2 = new System.Windows.Forms.Label();
            this.tbFormBonsParken2 = new System.Windows.Forms.TextBox();
            this.lblFormBonsParkenBez2 = new System.Windows.Forms.Label();
            this.tbFormBonsParkenBez2 = new System.Windows.Forms.TextBox();
            this.lblBonierLimitKZ = new System.Windows.Forms.Label();
            this.xtbBonierLimitKZ = new XTextBox.XTextBox();
            this.lblBonierLimitMenge = new System.Windows.Forms.Label();
            this.xtbBonierLimitMenge = new XTextBox.XTextBox();
            this.lblBonierLimitTischVon = new System.Windows.Forms.Label();
            this.xtbBonierLimitTischVon = new XTextBox.XTextBox();
            this.lblBonierLimitTischBis = new System.Windows.Forms.Label();
            this.xtbBonierLimitTischBis = new XTextBox.XTextBox();
            this.btnFormDruckerSeiteneinzug = new System.Windows.Forms.Button();
            this.btnFormDruckerAlias = new System.Windows.Forms.Button();
            this.btnFormDruckerErsatz = new System.Windows.Forms.Button();
            this.btnFormDruckerIP = new System.Windows.Forms.Button();
            this.lblFormBonStKop = new System.Windows.Forms.Label();
            this.xtbFormBonStKop = new XTextBox.XTextBox();
            this.uGroupBoxBonSt = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblFormBonSt = new System.Windows.Forms.Label();
            this.lblFormBonStTiGr = new System.Windows.Forms.Label();
            this.lblFormBonStLa = new System.Windows.Forms.Label();
            this.lblFormBonStSc = new System.Windows.Forms.Label();
            this.lblFormBonStNr1 = new System.Windows.Forms.Label();
            this.tbFormBonSt_1 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_1 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_1 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_1 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr2 = new System.Windows.Forms.Label();
            this.tbFormBonSt_2 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_2 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_2 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_2 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr3 = new System.Windows.Forms.Label();
            this.tbFormBonSt_3 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_3 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_3 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_3 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr4 = new System.Windows.Forms.Label();
            this.tbFormBonSt_4 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_4 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_4 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_4 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr5 = new System.Windows.Forms.Label();
            this.tbFormBonSt_5 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_5 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_5 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_5 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr6 = new System.Windows.Forms.Label();
            this.tbFormBonSt_6 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_6 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_6 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_6 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr7 = new System.Windows.Forms.Label();
            this.tbFormBonSt_7 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_7 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_7 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_7 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr8 = new System.Windows.Forms.Label();
            this.tbFormBonSt_8 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_8 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_8 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_8 = new System.Windows.Forms.TextBox();
            this.lblFormBonStNr9 = new System.Windows.Forms.Label();
            this.tbFormBonSt_9 = new System.Windows.Forms.TextBox();
            this.tbFormBonStTiGr_9 = new System.Windows.Forms.TextBox();
            this.tbFormBonStLa_9 = new System.Windows.Forms.TextBox();
            this.tbFormBonStSc_9 = new System.Windows.Forms.TextBox();
            this.uGroupBoxTransTrans = new Infragistics.Win.Misc.UltraGroupBox();
            this.rbTransKein = new System.Windows.Forms.RadioButton();
            this.rbTransWalla = new System.Windows.Forms.RadioButton();
            this.rbTransTBTalt = new System.Windows.Forms.RadioButton();
            this.rbTransTBT = new System.Windows.Forms.RadioButton();
            this.rbTransDIN66019 = new System.Windows.Forms.RadioButton();
            this.rbTransE8 = new System.Windows.Forms.RadioButton();
            this.rbTransE9 = new System.Windows.Forms.RadioButton();
            this.rbTransGruber = new System.Windows.Forms.RadioButton();
            this.rbTransNoris = new System.Windows.Forms.RadioButton();
            this.rbTransHartek1 = new System.Windows.Forms.RadioButton();
            this.rbTransHartek2Alt = new System.Windows.Forms.RadioButton();
            this.rbTransHartek2 = new System.Windows.Forms.RadioButton();
            this.rbTransElresta = new System.Windows.Forms.RadioButton();
            this.rbTransNewsElectronic = new System.Windows.Forms.RadioButton();
            this.rbTransAddimat = new System.Windows.Forms.RadioButton();
            this.rbTransMelitta = new System.Windows.Forms.RadioButton();
            this.rbTransDemo = new System.Windows.Forms.RadioButton();
            this.rbTransFidelio = new System.Windows.Forms.RadioButton();
            this.rbTransFilial = new System.Windows.Forms.RadioButton();
            this.rbTransChipEinl = new System.Windows.Forms.RadioButton();
            this.rbTransEKarte = new System.Windows.Forms.RadioButton();
            this.rbTransBondruckKDisp = new System.Windows.Forms.RadioButton();
            this.rbTransEnomatic = new System.Windows.Forms.RadioButton();
            this.rbTransHartek3 = new System.Windows.Forms.RadioButton();
            this.lblTransCom = new System.Windows.Forms.Label();
            this.uceTransCom = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblTransIP = new System.Windows.Forms.Label();
            this.tbTransIP = new System.Windows.Forms.TextBox();
            this.lblTransIP_Timeout = new System.Windows.Forms.Label();
            this.xtbTransIP_Timeout = new XTextBox.XTextBox();
            this.lblTransSchanktisch = new System.Windows.Forms.Label();
            this.xtbTransSchanktisch = new XTextBox.XTextBox();
            this.lblTransPause = new System.Windows.Forms.Label();
            this.xtbTransPause = new XTextBox.XTextBox();
            this.lblTransArtikelNrRgDruck = new System.Windows.Forms.Label();
            this.xtbTransArtikelNrRgDruck = new XTextBox.XTextBox();
            this.ucbTransZiAktual = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransTouchAktual = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransFilialTCPIP = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransSchanktischBedAdd = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransSchanktischRgDruck = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransBdAnmErl = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransBdAbmErl = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransMinimieren = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransSchankkreditUmleiten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTransSchankkreditUmleiten = new System.Windows.Forms.Label();
            this.xtbTransSchankkreditUmleiten = new XTextBox.XTextBox();
            this.ucbTransKreditHoechsteNr = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uGroupBoxTransKasse = new Infragistics.Win.Misc.UltraGroupBox();
            this.ucbTransKredit = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbTransStarten = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTransStarten = new System.Windows.Forms.Label();
            this.xtbTransStarten = new XTextBox.XTextBox();
            this.ucbTransPruefen = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblTransPruefen = new System.Windows.Forms.Label();
            this.xtbTransPruefen_1 = new XTextBox.XTextBox();
            this.xtbTransPruefen_2 = new XTextBox.XTextBox();
            this.xtbTransPruefen_3 = new XTextBox.XTextBox();
            this.lblTransKredit = new System.Windows.Forms.Label();
            this.xtbTransKredit_1 = new XTextBox.XTextBox();
            this.xtbTransKredit2_1 = new XTextBox.XTextBox();
            this.xtbTransKredit_2 = new XTextBox.XTextBox();
            this.xtbTransKredit2_2 = new XTextBox.XTextBox();
            this.xtbTransKredit_3 = new XTextBox.XTextBox();
            this.xtbTransKredit2_3 = new XTextBox.XTextBox();
            this.xtbTransKredit_4 = new XTextBox.XTextBox();
            this.xtbTransKredit2_4 = new XTextBox.XTextBox();
            this.uBtnSpeichern = new Infragistics.Win.Misc.UltraButton();
            this.uBtnSchliessen = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).BeginInit();
            this.ultraTabPageControlDiv.SuspendLayout();
            this.ultraTabPageControlBon.SuspendLayout();
            this.ultraTabPageControlTisch.SuspendLayout();
            this.ultraTabPageControlForm.SuspendLayout();
            this.ultraTabPageControlTransfer.SuspendLayout();
            this.groupBoxDivArt.SuspendLayout();
            this.groupBoxDivOM.SuspendLayout();
            this.groupBoxDivLager.SuspendLayout();
            this.groupBoxDivNachBon.SuspendLayout();
            this.groupBoxDivBonSort.SuspendLayout();
            this.groupBoxDivRgSort.SuspendLayout();
            this.groupBoxTischAnsicht.SuspendLayout();
            this.uGroupBoxBonSt.SuspendLayout();
            this.uGroupBoxTransTrans.SuspendLayout();
            this.uGroupBoxTransKasse.SuspendLayout();
            this.SuspendLayout();
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(89)))), ((int)(((byte)(135)))), ((int)(((byte)(214)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(7)))), ((int)(((byte)(59)))), ((int)(((byte)(150)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            // 
            // ultraTabControl1
            // 
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControlDiv);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControlBon);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControlTisch);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControlForm);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControlTransfer);
            this.ultraTabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraTabControl1.Location = new System.Drawing.Point(12, 12);
            this.ultraTabControl1.Name = "ultraTabControl1";
            this.ultraTabControl1.SelectedIndex = 0;
            this.ultraTabControl1.Size = new System.Drawing.Size(976, 574);
            this.ultraTabControl1.TabIndex = 1;
            // 
            // ultraTabPageControlDiv
            // 
            this.ultraTabPageControlDiv.Controls.Add(this.lblWSNR);
            this.ultraTabPageControlDiv.Controls.Add(this.xtbWSNR);
            this.ultraTabPageControlDiv.Controls.Add(this.lblWS_Name);
            this.ultraTabPageControlDiv.Controls.Add(this.tbWS_Name);
            this.ultraTabPageControlDiv.Controls.Add(this.groupBoxDivArt);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivBetriebe);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivBetriebe);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivBed);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivBed);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivVollbild);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivPwVorg);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivPwVorg);
            this.ultraTabPageControlDiv.Controls.Add(this.xtbDivPwVorg);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivAltTab);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivHauptmaske);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivProgstartBonier);
            this.ultraTabPageControlDiv.Controls.Add(this.groupBoxDivOM);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivOM_COM);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_COM);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivOM_IniNr);
            this.ultraTabPageControlDiv.Controls.Add(this.xtbDivOM_IniNr);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivOM_Code);
            this.ultraTabPageControlDiv.Controls.Add(this.xtbDivOM_Code);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_RgAnzVor);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_RgAnzNach);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_RgFormMerken);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_RgAnzeigen);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_ZI_SortZI);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivOM_ZI_SortName);
            this.ultraTabPageControlDiv.Controls.Add(this.groupBoxDivLager);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivLager);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivLager);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivLagerRezeptur);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivLagerRezeptur);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivKarte);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivKarte);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivKarteMenu);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivKarteMenu);
            this.ultraTabPageControlDiv.Controls.Add(this.lblDivKarteLager);
            this.ultraTabPageControlDiv.Controls.Add(this.uceDivKarteLager);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivGrafikKraeftigeFarben);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivGrafikButtonsOhneFarbverlauf);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbDivSB_Loesung);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbShutdown);
            this.ultraTabPageControlDiv.Controls.Add(this.ucbShutdownRestart);
            this.ultraTabPageControlDiv.Name = "ultraTabPageControlDiv";
            this.ultraTabPageControlDiv.Text = "Arbeitsplatz";
            this.ultraTabPageControlDiv.UseVisualStyleBackColor = true;
            // 
            // ultraTabPageControlBon
            // 
            this.ultraTabPageControlBon.Controls.Add(this.groupBoxDivNachBon);
            this.ultraTabPageControlBon.Controls.Add(this.groupBoxDivBonSort);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivBonSortButtonGang);
            this.ultraTabPageControlBon.Controls.Add(this.groupBoxDivRgSort);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivBonSofortVerb);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRetrUeberspr);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDiv_Bonierzeilen);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDiv_SammelnArtikelPreis0loeschen);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDiv_SammelnBeilPreis0loeschen);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDiv_KarteMerken);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDiv_Lock);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivBonZeilenGross);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRabatt);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRgDruckVerpfl);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRgDruckKein);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRgDruckFrage);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRgDruckFrageDuplikat);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRgReKorrStornoRg);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivRgProArtikel);
            this.ultraTabPageControlBon.Controls.Add(this.lblBedButtons);
            this.ultraTabPageControlBon.Controls.Add(this.xtbBedButtons);
            this.ultraTabPageControlBon.Controls.Add(this.ucbBedButtonsAbmelden);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivTiGrStatistik);
            this.ultraTabPageControlBon.Controls.Add(this.ucbPLZ);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivLogBonier);
            this.ultraTabPageControlBon.Controls.Add(this.ucbDivBedAbrPW2);
            this.ultraTabPageControlBon.Controls.Add(this.ucbMixAndMatch);
            this.ultraTabPageControlBon.Controls.Add(this.lblMixAndMatchVariante);
            this.ultraTabPageControlBon.Controls.Add(this.xtbMixAndMatchVariante);
            this.ultraTabPageControlBon.Controls.Add(this.ucbZimmerbuchen);
            this.ultraTabPageControlBon.Controls.Add(this.ucbAltersabfrage);
            this.ultraTabPageControlBon.Controls.Add(this.ucbQuickScan);
            this.ultraTabPageControlBon.Name = "ultraTabPageControlBon";
            this.ultraTabPageControlBon.Text = "Bonieren";
            this.ultraTabPageControlBon.UseVisualStyleBackColor = true;
            // 
            // ultraTabPageControlTisch
            // 
            this.ultraTabPageControlTisch.Controls.Add(this.groupBoxTischAnsicht);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischZiPlan);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischVorgabe);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischVorgabe);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischRaeume);
            this.ultraTabPageControlTisch.Controls.Add(this.uComboEditorTischRaeume);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischEingUeberspr);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischGleichZimmer);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischZuordnTiZi);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischZuordnZiTi);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischGleichZimmerTischeingabe);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischFarbAend);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischFarbAend);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischVerlassenMin);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischVerlassenMin);
            this.ultraTabPageControlTisch.Controls.Add(this.ucbTischAutomLoeschen);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischBedAbmeldenMin);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischBedAbmeldenMin);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischAusnahmen);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeVon1);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeBis1);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeVon2);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeBis2);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeVon3);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeBis3);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeVon4);
            this.ultraTabPageControlTisch.Controls.Add(this.xtbTischAusnahmeBis4);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischErlaubteRaeume);
            this.ultraTabPageControlTisch.Controls.Add(this.ulvTischRaeume);
            this.ultraTabPageControlTisch.Controls.Add(this.lblTischErlaubteTiGruppen);
            this.ultraTabPageControlTisch.Controls.Add(this.ulvTischTiGruppen);
            this.ultraTabPageControlTisch.Name = "ultraTabPageControlTisch";
            this.ultraTabPageControlTisch.Text = "Tisch";
            this.ultraTabPageControlTisch.UseVisualStyleBackColor = true;
            // 
            // ultraTabPageControlForm
            // 
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormZwRgMgKZ);
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormKommAufBon);
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormBonStErl);
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormBonStErlNurChef);
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormKDispNurGang1sofort);
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormTgBez);
            this.ultraTabPageControlForm.Controls.Add(this.ucbFormA4);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormLetzteOfflKop);
            this.ultraTabPageControlForm.Controls.Add(this.udtFormLetzteOfflKop);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormPfadCrw);
            this.ultraTabPageControlForm.Controls.Add(this.tbFormPfadCrw);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormBonsParken1);
            this.ultraTabPageControlForm.Controls.Add(this.tbFormBonsParken1);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormBonsParkenBez1);
            this.ultraTabPageControlForm.Controls.Add(this.tbFormBonsParkenBez1);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormBonsParken2);
            this.ultraTabPageControlForm.Controls.Add(this.tbFormBonsParken2);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormBonsParkenBez2);
            this.ultraTabPageControlForm.Controls.Add(this.tbFormBonsParkenBez2);
            this.ultraTabPageControlForm.Controls.Add(this.lblBonierLimitKZ);
            this.ultraTabPageControlForm.Controls.Add(this.xtbBonierLimitKZ);
            this.ultraTabPageControlForm.Controls.Add(this.lblBonierLimitMenge);
            this.ultraTabPageControlForm.Controls.Add(this.xtbBonierLimitMenge);
            this.ultraTabPageControlForm.Controls.Add(this.lblBonierLimitTischVon);
            this.ultraTabPageControlForm.Controls.Add(this.xtbBonierLimitTischVon);
            this.ultraTabPageControlForm.Controls.Add(this.lblBonierLimitTischBis);
            this.ultraTabPageControlForm.Controls.Add(this.xtbBonierLimitTischBis);
            this.ultraTabPageControlForm.Controls.Add(this.btnFormDruckerSeiteneinzug);
            this.ultraTabPageControlForm.Controls.Add(this.btnFormDruckerAlias);
            this.ultraTabPageControlForm.Controls.Add(this.btnFormDruckerErsatz);
            this.ultraTabPageControlForm.Controls.Add(this.btnFormDruckerIP);
            this.ultraTabPageControlForm.Controls.Add(this.lblFormBonStKop);
            this.ultraTabPageControlForm.Controls.Add(this.xtbFormBonStKop);
            this.ultraTabPageControlForm.Controls.Add(this.uGroupBoxBonSt);
            this.ultraTabPageControlForm.Name = "ultraTabPageControlForm";
            this.ultraTabPageControlForm.Text = "Formulare";
            this.ultraTabPageControlForm.UseVisualStyleBackColor = true;
            // 
            // ultraTabPageControlTransfer
            // 
            this.ultraTabPageControlTransfer.Controls.Add(this.uGroupBoxTransTrans);
            this.ultraTabPageControlTransfer.Controls.Add(this.uGroupBoxTransKasse);
            this.ultraTabPageControlTransfer.Name = "ultraTabPageControlTransfer";
            this.ultraTabPageControlTransfer.Text = "Übertragung";
            this.ultraTabPageControlTransfer.UseVisualStyleBackColor = true;
            // 
            // lblWSNR
            // 
            this.lblWSNR.AutoSize = true;
            this.lblWSNR.Location = new System.Drawing.Point(10, 15);
            this.lblWSNR.Name = "lblWSNR";
            this.lblWSNR.Text = "Arbeitsplatz";
            // 
            // xtbWSNR
            // 
            this.xtbWSNR.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbWSNR.Location = new System.Drawing.Point(120, 12);
            this.xtbWSNR.Name = "xtbWSNR";
            this.xtbWSNR.Size = new System.Drawing.Size(50, 20);
            this.xtbWSNR.TabIndex = 2;
            this.xtbWSNR.ReadOnly = true;
            // 
            // lblWS_Name
            // 
            this.lblWS_Name.AutoSize = true;
            this.lblWS_Name.Location = new System.Drawing.Point(10, 41);
            this.lblWS_Name.Name = "lblWS_Name";
            this.lblWS_Name.Text = "Bezeichnung";
            // 
            // tbWS_Name
            // 
            this.tbWS_Name.Location = new System.Drawing.Point(120, 38);
            this.tbWS_Name.MaxLength = 20;
            this.tbWS_Name.Name = "tbWS_Name";
            this.tbWS_Name.Size = new System.Drawing.Size(180, 20);
            this.tbWS_Name.TabIndex = 3;
            // 
            // groupBoxDivArt
            // 
            this.groupBoxDivArt.Controls.Add(this.rbDivBueroplatz);
            this.groupBoxDivArt.Controls.Add(this.rbDivKassenplatz);
            this.groupBoxDivArt.Controls.Add(this.rbDivOM);
            this.groupBoxDivArt.Controls.Add(this.rbDivPocketPC);
            this.groupBoxDivArt.Controls.Add(this.rbDivLiveMonitor);
            this.groupBoxDivArt.Controls.Add(this.rbDivSPh);
            this.groupBoxDivArt.Location = new System.Drawing.Point(10, 64);
            this.groupBoxDivArt.Name = "groupBoxDivArt";
            this.groupBoxDivArt.Size = new System.Drawing.Size(300, 166);
            this.groupBoxDivArt.TabIndex = 4;
            this.groupBoxDivArt.Text = "Art des Arbeitsplatzes";
            // 
            // rbDivBueroplatz
            // 
            this.rbDivBueroplatz.Location = new System.Drawing.Point(8, 18);
            this.rbDivBueroplatz.Name = "rbDivBueroplatz";
            this.rbDivBueroplatz.Size = new System.Drawing.Size(284, 20);
            this.rbDivBueroplatz.TabIndex = 5;
            this.rbDivBueroplatz.Text = "Büroarbeitsplatz";
            // 
            // rbDivKassenplatz
            // 
            this.rbDivKassenplatz.Location = new System.Drawing.Point(8, 42);
            this.rbDivKassenplatz.Name = "rbDivKassenplatz";
            this.rbDivKassenplatz.Size = new System.Drawing.Size(284, 20);
            this.rbDivKassenplatz.TabIndex = 6;
            this.rbDivKassenplatz.Text = "Kassenplatz";
            // 
            // rbDivOM
            // 
            this.rbDivOM.Location = new System.Drawing.Point(8, 66);
            this.rbDivOM.Name = "rbDivOM";
            this.rbDivOM.Size = new System.Drawing.Size(284, 20);
            this.rbDivOM.TabIndex = 7;
            this.rbDivOM.Text = "Orderman";
            // 
            // rbDivPocketPC
            // 
            this.rbDivPocketPC.Location = new System.Drawing.Point(8, 90);
            this.rbDivPocketPC.Name = "rbDivPocketPC";
            this.rbDivPocketPC.Size = new System.Drawing.Size(284, 20);
            this.rbDivPocketPC.TabIndex = 8;
            this.rbDivPocketPC.Text = "PocketPC";
            // 
            // rbDivLiveMonitor
            // 
            this.rbDivLiveMonitor.Location = new System.Drawing.Point(8, 114);
            this.rbDivLiveMonitor.Name = "rbDivLiveMonitor";
            this.rbDivLiveMonitor.Size = new System.Drawing.Size(284, 20);
            this.rbDivLiveMonitor.TabIndex = 9;
            this.rbDivLiveMonitor.Text = "LiveMonitor";
            // 
            // rbDivSPh
            // 
            this.rbDivSPh.Location = new System.Drawing.Point(8, 138);
            this.rbDivSPh.Name = "rbDivSPh";
            this.rbDivSPh.Size = new System.Drawing.Size(284, 20);
            this.rbDivSPh.TabIndex = 10;
            this.rbDivSPh.Text = "SmartPhone";
            // 
            // lblDivBetriebe
            // 
            this.lblDivBetriebe.AutoSize = true;
            this.lblDivBetriebe.Location = new System.Drawing.Point(10, 239);
            this.lblDivBetriebe.Name = "lblDivBetriebe";
            this.lblDivBetriebe.Text = "Betrieb";
            // 
            // uceDivBetriebe
            // 
            this.uceDivBetriebe.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivBetriebe.Location = new System.Drawing.Point(120, 236);
            this.uceDivBetriebe.Name = "uceDivBetriebe";
            this.uceDivBetriebe.Size = new System.Drawing.Size(180, 21);
            this.uceDivBetriebe.TabIndex = 11;
            // 
            // lblDivBed
            // 
            this.lblDivBed.AutoSize = true;
            this.lblDivBed.Location = new System.Drawing.Point(10, 265);
            this.lblDivBed.Name = "lblDivBed";
            this.lblDivBed.Text = "Bediener autom.";
            // 
            // uceDivBed
            // 
            this.uceDivBed.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivBed.Location = new System.Drawing.Point(120, 262);
            this.uceDivBed.Name = "uceDivBed";
            this.uceDivBed.Size = new System.Drawing.Size(180, 21);
            this.uceDivBed.TabIndex = 12;
            // 
            // ucbDivVollbild
            // 
            this.ucbDivVollbild.Location = new System.Drawing.Point(10, 288);
            this.ucbDivVollbild.Name = "ucbDivVollbild";
            this.ucbDivVollbild.Size = new System.Drawing.Size(300, 20);
            this.ucbDivVollbild.TabIndex = 13;
            this.ucbDivVollbild.Text = "Vollbild";
            // 
            // ucbDivPwVorg
            // 
            this.ucbDivPwVorg.Location = new System.Drawing.Point(10, 312);
            this.ucbDivPwVorg.Name = "ucbDivPwVorg";
            this.ucbDivPwVorg.Size = new System.Drawing.Size(300, 20);
            this.ucbDivPwVorg.TabIndex = 14;
            this.ucbDivPwVorg.Text = "Passwortvorgabe";
            // 
            // lblDivPwVorg
            // 
            this.lblDivPwVorg.AutoSize = true;
            this.lblDivPwVorg.Location = new System.Drawing.Point(10, 339);
            this.lblDivPwVorg.Name = "lblDivPwVorg";
            this.lblDivPwVorg.Text = "Passwort";
            // 
            // xtbDivPwVorg
            // 
            this.xtbDivPwVorg.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbDivPwVorg.Location = new System.Drawing.Point(120, 336);
            this.xtbDivPwVorg.MaxLength = 1;
            this.xtbDivPwVorg.Name = "xtbDivPwVorg";
            this.xtbDivPwVorg.Size = new System.Drawing.Size(50, 20);
            this.xtbDivPwVorg.TabIndex = 15;
            // 
            // ucbDivAltTab
            // 
            this.ucbDivAltTab.Location = new System.Drawing.Point(10, 362);
            this.ucbDivAltTab.Name = "ucbDivAltTab";
            this.ucbDivAltTab.Size = new System.Drawing.Size(300, 20);
            this.ucbDivAltTab.TabIndex = 16;
            this.ucbDivAltTab.Text = "Alt+Tab erlauben";
            // 
            // ucbDivHauptmaske
            // 
            this.ucbDivHauptmaske.Location = new System.Drawing.Point(10, 386);
            this.ucbDivHauptmaske.Name = "ucbDivHauptmaske";
            this.ucbDivHauptmaske.Size = new System.Drawing.Size(300, 20);
            this.ucbDivHauptmaske.TabIndex = 17;
            this.ucbDivHauptmaske.Text = "Hauptmaske";
            // 
            // ucbDivProgstartBonier
            // 
            this.ucbDivProgstartBonier.Location = new System.Drawing.Point(10, 410);
            this.ucbDivProgstartBonier.Name = "ucbDivProgstartBonier";
            this.ucbDivProgstartBonier.Size = new System.Drawing.Size(300, 20);
            this.ucbDivProgstartBonier.TabIndex = 18;
            this.ucbDivProgstartBonier.Text = "Programmstart in Boniermaske";
            // 
            // groupBoxDivOM
            // 
            this.groupBoxDivOM.Controls.Add(this.rbDivOM_DonMax);
            this.groupBoxDivOM.Controls.Add(this.rbDivOM_Sol);
            this.groupBoxDivOM.Location = new System.Drawing.Point(325, 12);
            this.groupBoxDivOM.Name = "groupBoxDivOM";
            this.groupBoxDivOM.Size = new System.Drawing.Size(300, 70);
            this.groupBoxDivOM.TabIndex = 19;
            this.groupBoxDivOM.Text = "Orderman";
            // 
            // rbDivOM_DonMax
            // 
            this.rbDivOM_DonMax.Location = new System.Drawing.Point(8, 18);
            this.rbDivOM_DonMax.Name = "rbDivOM_DonMax";
            this.rbDivOM_DonMax.Size = new System.Drawing.Size(284, 20);
            this.rbDivOM_DonMax.TabIndex = 20;
            this.rbDivOM_DonMax.Text = "Don/Max";
            // 
            // rbDivOM_Sol
            // 
            this.rbDivOM_Sol.Location = new System.Drawing.Point(8, 42);
            this.rbDivOM_Sol.Name = "rbDivOM_Sol";
            this.rbDivOM_Sol.Size = new System.Drawing.Size(284, 20);
            this.rbDivOM_Sol.TabIndex = 21;
            this.rbDivOM_Sol.Text = "Sol";
            // 
            // lblDivOM_COM
            // 
            this.lblDivOM_COM.AutoSize = true;
            this.lblDivOM_COM.Location = new System.Drawing.Point(325, 91);
            this.lblDivOM_COM.Name = "lblDivOM_COM";
            this.lblDivOM_COM.Text = "Schnittstelle";
            // 
            // ucbDivOM_COM
            // 
            this.ucbDivOM_COM.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.ucbDivOM_COM.Location = new System.Drawing.Point(435, 88);
            this.ucbDivOM_COM.Name = "ucbDivOM_COM";
            this.ucbDivOM_COM.Size = new System.Drawing.Size(100, 21);
            this.ucbDivOM_COM.TabIndex = 22;
            // 
            // lblDivOM_IniNr
            // 
            this.lblDivOM_IniNr.AutoSize = true;
            this.lblDivOM_IniNr.Location = new System.Drawing.Point(325, 117);
            this.lblDivOM_IniNr.Name = "lblDivOM_IniNr";
            this.lblDivOM_IniNr.Text = "INI-Nr.";
            // 
            // xtbDivOM_IniNr
            // 
            this.xtbDivOM_IniNr.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbDivOM_IniNr.Location = new System.Drawing.Point(435, 114);
            this.xtbDivOM_IniNr.Name = "xtbDivOM_IniNr";
            this.xtbDivOM_IniNr.Size = new System.Drawing.Size(60, 20);
            this.xtbDivOM_IniNr.TabIndex = 23;
            // 
            // lblDivOM_Code
            // 
            this.lblDivOM_Code.AutoSize = true;
            this.lblDivOM_Code.Location = new System.Drawing.Point(325, 143);
            this.lblDivOM_Code.Name = "lblDivOM_Code";
            this.lblDivOM_Code.Text = "Code-Stellen";
            // 
            // xtbDivOM_Code
            // 
            this.xtbDivOM_Code.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbDivOM_Code.Location = new System.Drawing.Point(435, 140);
            this.xtbDivOM_Code.Name = "xtbDivOM_Code";
            this.xtbDivOM_Code.Size = new System.Drawing.Size(60, 20);
            this.xtbDivOM_Code.TabIndex = 24;
            // 
            // ucbDivOM_RgAnzVor
            // 
            this.ucbDivOM_RgAnzVor.Location = new System.Drawing.Point(325, 166);
            this.ucbDivOM_RgAnzVor.Name = "ucbDivOM_RgAnzVor";
            this.ucbDivOM_RgAnzVor.Size = new System.Drawing.Size(300, 20);
            this.ucbDivOM_RgAnzVor.TabIndex = 25;
            this.ucbDivOM_RgAnzVor.Text = "Rechnung anzeigen vor Zahlung";
            // 
            // ucbDivOM_RgAnzNach
            // 
            this.ucbDivOM_RgAnzNach.Location = new System.Drawing.Point(325, 190);
            this.ucbDivOM_RgAnzNach.Name = "ucbDivOM_RgAnzNach";
            this.ucbDivOM_RgAnzNach.Size = new System.Drawing.Size(300, 20);
            this.ucbDivOM_RgAnzNach.TabIndex = 26;
            this.ucbDivOM_RgAnzNach.Text = "Rechnung anzeigen nach Zahlung";
            // 
            // ucbDivOM_RgFormMerken
            // 
            this.ucbDivOM_RgFormMerken.Location = new System.Drawing.Point(325, 214);
            this.ucbDivOM_RgFormMerken.Name = "ucbDivOM_RgFormMerken";
            this.ucbDivOM_RgFormMerken.Size = new System.Drawing.Size(300, 20);
            this.ucbDivOM_RgFormMerken.TabIndex = 27;
            this.ucbDivOM_RgFormMerken.Text = "Rechnungsformular merken";
            // 
            // ucbDivOM_RgAnzeigen
            // 
            this.ucbDivOM_RgAnzeigen.Location = new System.Drawing.Point(325, 238);
            this.ucbDivOM_RgAnzeigen.Name = "ucbDivOM_RgAnzeigen";
            this.ucbDivOM_RgAnzeigen.Size = new System.Drawing.Size(300, 20);
            this.ucbDivOM_RgAnzeigen.TabIndex = 28;
            this.ucbDivOM_RgAnzeigen.Text = "Button Rechnung";
            // 
            // ucbDivOM_ZI_SortZI
            // 
            this.ucbDivOM_ZI_SortZI.Location = new System.Drawing.Point(325, 262);
            this.ucbDivOM_ZI_SortZI.Name = "ucbDivOM_ZI_SortZI";
            this.ucbDivOM_ZI_SortZI.Size = new System.Drawing.Size(300, 20);
            this.ucbDivOM_ZI_SortZI.TabIndex = 29;
            this.ucbDivOM_ZI_SortZI.Text = "Buchungen nach Zimmer sortieren";
            // 
            // ucbDivOM_ZI_SortName
            // 
            this.ucbDivOM_ZI_SortName.Location = new System.Drawing.Point(325, 286);
            this.ucbDivOM_ZI_SortName.Name = "ucbDivOM_ZI_SortName";
            this.ucbDivOM_ZI_SortName.Size = new System.Drawing.Size(300, 20);
            this.ucbDivOM_ZI_SortName.TabIndex = 30;
            this.ucbDivOM_ZI_SortName.Text = "Buchungen nach Name sortieren";
            // 
            // groupBoxDivLager
            // 
            this.groupBoxDivLager.Controls.Add(this.rbDivLagerBed);
            this.groupBoxDivLager.Controls.Add(this.rbDivLagerNr);
            this.groupBoxDivLager.Location = new System.Drawing.Point(640, 12);
            this.groupBoxDivLager.Name = "groupBoxDivLager";
            this.groupBoxDivLager.Size = new System.Drawing.Size(310, 70);
            this.groupBoxDivLager.TabIndex = 31;
            this.groupBoxDivLager.Text = "Lager";
            // 
            // rbDivLagerBed
            // 
            this.rbDivLagerBed.Location = new System.Drawing.Point(8, 18);
            this.rbDivLagerBed.Name = "rbDivLagerBed";
            this.rbDivLagerBed.Size = new System.Drawing.Size(294, 20);
            this.rbDivLagerBed.TabIndex = 32;
            this.rbDivLagerBed.Text = "Lager des Servers";
            // 
            // rbDivLagerNr
            // 
            this.rbDivLagerNr.Location = new System.Drawing.Point(8, 42);
            this.rbDivLagerNr.Name = "rbDivLagerNr";
            this.rbDivLagerNr.Size = new System.Drawing.Size(294, 20);
            this.rbDivLagerNr.TabIndex = 33;
            this.rbDivLagerNr.Text = "Lager Nr.";
            // 
            // lblDivLager
            // 
            this.lblDivLager.AutoSize = true;
            this.lblDivLager.Location = new System.Drawing.Point(640, 91);
            this.lblDivLager.Name = "lblDivLager";
            this.lblDivLager.Text = "Lager";
            // 
            // uceDivLager
            // 
            this.uceDivLager.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivLager.Location = new System.Drawing.Point(750, 88);
            this.uceDivLager.Name = "uceDivLager";
            this.uceDivLager.Size = new System.Drawing.Size(180, 21);
            this.uceDivLager.TabIndex = 34;
            // 
            // lblDivLagerRezeptur
            // 
            this.lblDivLagerRezeptur.AutoSize = true;
            this.lblDivLagerRezeptur.Location = new System.Drawing.Point(640, 117);
            this.lblDivLagerRezeptur.Name = "lblDivLagerRezeptur";
            this.lblDivLagerRezeptur.Text = "Lager Rezeptur";
            // 
            // uceDivLagerRezeptur
            // 
            this.uceDivLagerRezeptur.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivLagerRezeptur.Location = new System.Drawing.Point(750, 114);
            this.uceDivLagerRezeptur.Name = "uceDivLagerRezeptur";
            this.uceDivLagerRezeptur.Size = new System.Drawing.Size(180, 21);
            this.uceDivLagerRezeptur.TabIndex = 35;
            // 
            // lblDivKarte
            // 
            this.lblDivKarte.AutoSize = true;
            this.lblDivKarte.Location = new System.Drawing.Point(640, 143);
            this.lblDivKarte.Name = "lblDivKarte";
            this.lblDivKarte.Text = "Karte";
            // 
            // uceDivKarte
            // 
            this.uceDivKarte.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivKarte.Location = new System.Drawing.Point(750, 140);
            this.uceDivKarte.Name = "uceDivKarte";
            this.uceDivKarte.Size = new System.Drawing.Size(180, 21);
            this.uceDivKarte.TabIndex = 36;
            // 
            // lblDivKarteMenu
            // 
            this.lblDivKarteMenu.AutoSize = true;
            this.lblDivKarteMenu.Location = new System.Drawing.Point(640, 169);
            this.lblDivKarteMenu.Name = "lblDivKarteMenu";
            this.lblDivKarteMenu.Text = "Karte Menü";
            // 
            // uceDivKarteMenu
            // 
            this.uceDivKarteMenu.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivKarteMenu.Location = new System.Drawing.Point(750, 166);
            this.uceDivKarteMenu.Name = "uceDivKarteMenu";
            this.uceDivKarteMenu.Size = new System.Drawing.Size(180, 21);
            this.uceDivKarteMenu.TabIndex = 37;
            // 
            // lblDivKarteLager
            // 
            this.lblDivKarteLager.AutoSize = true;
            this.lblDivKarteLager.Location = new System.Drawing.Point(640, 195);
            this.lblDivKarteLager.Name = "lblDivKarteLager";
            this.lblDivKarteLager.Text = "Karte Lager";
            // 
            // uceDivKarteLager
            // 
            this.uceDivKarteLager.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceDivKarteLager.Location = new System.Drawing.Point(750, 192);
            this.uceDivKarteLager.Name = "uceDivKarteLager";
            this.uceDivKarteLager.Size = new System.Drawing.Size(180, 21);
            this.uceDivKarteLager.TabIndex = 38;
            // 
            // ucbDivGrafikKraeftigeFarben
            // 
            this.ucbDivGrafikKraeftigeFarben.Location = new System.Drawing.Point(640, 218);
            this.ucbDivGrafikKraeftigeFarben.Name = "ucbDivGrafikKraeftigeFarben";
            this.ucbDivGrafikKraeftigeFarben.Size = new System.Drawing.Size(310, 20);
            this.ucbDivGrafikKraeftigeFarben.TabIndex = 39;
            this.ucbDivGrafikKraeftigeFarben.Text = "Kräftige Farben";
            // 
            // ucbDivGrafikButtonsOhneFarbverlauf
            // 
            this.ucbDivGrafikButtonsOhneFarbverlauf.Location = new System.Drawing.Point(640, 242);
            this.ucbDivGrafikButtonsOhneFarbverlauf.Name = "ucbDivGrafikButtonsOhneFarbverlauf";
            this.ucbDivGrafikButtonsOhneFarbverlauf.Size = new System.Drawing.Size(310, 20);
            this.ucbDivGrafikButtonsOhneFarbverlauf.TabIndex = 40;
            this.ucbDivGrafikButtonsOhneFarbverlauf.Text = "Buttons ohne Farbverlauf";
            // 
            // ucbDivSB_Loesung
            // 
            this.ucbDivSB_Loesung.Location = new System.Drawing.Point(640, 266);
            this.ucbDivSB_Loesung.Name = "ucbDivSB_Loesung";
            this.ucbDivSB_Loesung.Size = new System.Drawing.Size(310, 20);
            this.ucbDivSB_Loesung.TabIndex = 41;
            this.ucbDivSB_Loesung.Text = "SB-Lösung";
            // 
            // ucbShutdown
            // 
            this.ucbShutdown.Location = new System.Drawing.Point(640, 290);
            this.ucbShutdown.Name = "ucbShutdown";
            this.ucbShutdown.Size = new System.Drawing.Size(310, 20);
            this.ucbShutdown.TabIndex = 42;
            this.ucbShutdown.Text = "Herunterfahren";
            // 
            // ucbShutdownRestart
            // 
            this.ucbShutdownRestart.Location = new System.Drawing.Point(640, 314);
            this.ucbShutdownRestart.Name = "ucbShutdownRestart";
            this.ucbShutdownRestart.Size = new System.Drawing.Size(310, 20);
            this.ucbShutdownRestart.TabIndex = 43;
            this.ucbShutdownRestart.Text = "Neu starten";
            // 
            // groupBoxDivNachBon
            // 
            this.groupBoxDivNachBon.Controls.Add(this.rbDivNachBonBedEing);
            this.groupBoxDivNachBon.Controls.Add(this.rbDivNachBonTischEing);
            this.groupBoxDivNachBon.Location = new System.Drawing.Point(10, 12);
            this.groupBoxDivNachBon.Name = "groupBoxDivNachBon";
            this.groupBoxDivNachBon.Size = new System.Drawing.Size(300, 70);
            this.groupBoxDivNachBon.TabIndex = 44;
            this.groupBoxDivNachBon.Text = "Nach dem Bonieren zurück zur";
            // 
            // rbDivNachBonBedEing
            // 
            this.rbDivNachBonBedEing.Location = new System.Drawing.Point(8, 18);
            this.rbDivNachBonBedEing.Name = "rbDivNachBonBedEing";
            this.rbDivNachBonBedEing.Size = new System.Drawing.Size(284, 20);
            this.rbDivNachBonBedEing.TabIndex = 45;
            this.rbDivNachBonBedEing.Text = "Bedienereingabe";
            // 
            // rbDivNachBonTischEing
            // 
            this.rbDivNachBonTischEing.Location = new System.Drawing.Point(8, 42);
            this.rbDivNachBonTischEing.Name = "rbDivNachBonTischEing";
            this.rbDivNachBonTischEing.Size = new System.Drawing.Size(284, 20);
            this.rbDivNachBonTischEing.TabIndex = 46;
            this.rbDivNachBonTischEing.Text = "Tischeingabe";
            // 
            // groupBoxDivBonSort
            // 
            this.groupBoxDivBonSort.Controls.Add(this.rbDivBonSortEingabe);
            this.groupBoxDivBonSort.Controls.Add(this.rbDivBonSortKZ);
            this.groupBoxDivBonSort.Location = new System.Drawing.Point(10, 88);
            this.groupBoxDivBonSort.Name = "groupBoxDivBonSort";
            this.groupBoxDivBonSort.Size = new System.Drawing.Size(300, 70);
            this.groupBoxDivBonSort.TabIndex = 47;
            this.groupBoxDivBonSort.Text = "Sortierung Bon";
            // 
            // rbDivBonSortEingabe
            // 
            this.rbDivBonSortEingabe.Location = new System.Drawing.Point(8, 18);
            this.rbDivBonSortEingabe.Name = "rbDivBonSortEingabe";
            this.rbDivBonSortEingabe.Size = new System.Drawing.Size(284, 20);
            this.rbDivBonSortEingabe.TabIndex = 48;
            this.rbDivBonSortEingabe.Text = "nach Eingabe";
            // 
            // rbDivBonSortKZ
            // 
            this.rbDivBonSortKZ.Location = new System.Drawing.Point(8, 42);
            this.rbDivBonSortKZ.Name = "rbDivBonSortKZ";
            this.rbDivBonSortKZ.Size = new System.Drawing.Size(284, 20);
            this.rbDivBonSortKZ.TabIndex = 49;
            this.rbDivBonSortKZ.Text = "nach Kennzeichen";
            // 
            // ucbDivBonSortButtonGang
            // 
            this.ucbDivBonSortButtonGang.Location = new System.Drawing.Point(10, 164);
            this.ucbDivBonSortButtonGang.Name = "ucbDivBonSortButtonGang";
            this.ucbDivBonSortButtonGang.Size = new System.Drawing.Size(300, 20);
            this.ucbDivBonSortButtonGang.TabIndex = 50;
            this.ucbDivBonSortButtonGang.Text = "Button Gang";
            // 
            // groupBoxDivRgSort
            // 
            this.groupBoxDivRgSort.Controls.Add(this.rbDivRgSortEingabe);
            this.groupBoxDivRgSort.Controls.Add(this.rbDivRgSortKZ);
            this.groupBoxDivRgSort.Controls.Add(this.rbDivRgSortWG);
            this.groupBoxDivRgSort.Location = new System.Drawing.Point(10, 188);
            this.groupBoxDivRgSort.Name = "groupBoxDivRgSort";
            this.groupBoxDivRgSort.Size = new System.Drawing.Size(300, 94);
            this.groupBoxDivRgSort.TabIndex = 51;
            this.groupBoxDivRgSort.Text = "Sortierung Rechnung";
            // 
            // rbDivRgSortEingabe
            // 
            this.rbDivRgSortEingabe.Location = new System.Drawing.Point(8, 18);
            this.rbDivRgSortEingabe.Name = "rbDivRgSortEingabe";
            this.rbDivRgSortEingabe.Size = new System.Drawing.Size(284, 20);
            this.rbDivRgSortEingabe.TabIndex = 52;
            this.rbDivRgSortEingabe.Text = "nach Eingabe";
            // 
            // rbDivRgSortKZ
            // 
            this.rbDivRgSortKZ.Location = new System.Drawing.Point(8, 42);
            this.rbDivRgSortKZ.Name = "rbDivRgSortKZ";
            this.rbDivRgSortKZ.Size = new System.Drawing.Size(284, 20);
            this.rbDivRgSortKZ.TabIndex = 53;
            this.rbDivRgSortKZ.Text = "nach Kennzeichen";
            // 
            // rbDivRgSortWG
            // 
            this.rbDivRgSortWG.Location = new System.Drawing.Point(8, 66);
            this.rbDivRgSortWG.Name = "rbDivRgSortWG";
            this.rbDivRgSortWG.Size = new System.Drawing.Size(284, 20);
            this.rbDivRgSortWG.TabIndex = 54;
            this.rbDivRgSortWG.Text = "nach Warengruppe";
            // 
            // ucbDivBonSofortVerb
            // 
            this.ucbDivBonSofortVerb.Location = new System.Drawing.Point(10, 288);
            this.ucbDivBonSofortVerb.Name = "ucbDivBonSofortVerb";
            this.ucbDivBonSofortVerb.Size = new System.Drawing.Size(300, 20);
            this.ucbDivBonSofortVerb.TabIndex = 55;
            this.ucbDivBonSofortVerb.Text = "Bon sofort verbuchen";
            // 
            // ucbDivRetrUeberspr
            // 
            this.ucbDivRetrUeberspr.Location = new System.Drawing.Point(10, 312);
            this.ucbDivRetrUeberspr.Name = "ucbDivRetrUeberspr";
            this.ucbDivRetrUeberspr.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRetrUeberspr.TabIndex = 56;
            this.ucbDivRetrUeberspr.Text = "Retour überspringen";
            // 
            // ucbDiv_Bonierzeilen
            // 
            this.ucbDiv_Bonierzeilen.Location = new System.Drawing.Point(10, 336);
            this.ucbDiv_Bonierzeilen.Name = "ucbDiv_Bonierzeilen";
            this.ucbDiv_Bonierzeilen.Size = new System.Drawing.Size(300, 20);
            this.ucbDiv_Bonierzeilen.TabIndex = 57;
            this.ucbDiv_Bonierzeilen.Text = "Bonierzeilen sammeln";
            // 
            // ucbDiv_SammelnArtikelPreis0loeschen
            // 
            this.ucbDiv_SammelnArtikelPreis0loeschen.Location = new System.Drawing.Point(10, 360);
            this.ucbDiv_SammelnArtikelPreis0loeschen.Name = "ucbDiv_SammelnArtikelPreis0loeschen";
            this.ucbDiv_SammelnArtikelPreis0loeschen.Size = new System.Drawing.Size(300, 20);
            this.ucbDiv_SammelnArtikelPreis0loeschen.TabIndex = 58;
            this.ucbDiv_SammelnArtikelPreis0loeschen.Text = "Artikel mit Preis 0 löschen";
            // 
            // ucbDiv_SammelnBeilPreis0loeschen
            // 
            this.ucbDiv_SammelnBeilPreis0loeschen.Location = new System.Drawing.Point(10, 384);
            this.ucbDiv_SammelnBeilPreis0loeschen.Name = "ucbDiv_SammelnBeilPreis0loeschen";
            this.ucbDiv_SammelnBeilPreis0loeschen.Size = new System.Drawing.Size(300, 20);
            this.ucbDiv_SammelnBeilPreis0loeschen.TabIndex = 59;
            this.ucbDiv_SammelnBeilPreis0loeschen.Text = "Beilagen mit Preis 0 löschen";
            // 
            // ucbDiv_KarteMerken
            // 
            this.ucbDiv_KarteMerken.Location = new System.Drawing.Point(325, 12);
            this.ucbDiv_KarteMerken.Name = "ucbDiv_KarteMerken";
            this.ucbDiv_KarteMerken.Size = new System.Drawing.Size(300, 20);
            this.ucbDiv_KarteMerken.TabIndex = 60;
            this.ucbDiv_KarteMerken.Text = "Letzte Karte merken";
            // 
            // ucbDiv_Lock
            // 
            this.ucbDiv_Lock.Location = new System.Drawing.Point(325, 36);
            this.ucbDiv_Lock.Name = "ucbDiv_Lock";
            this.ucbDiv_Lock.Size = new System.Drawing.Size(300, 20);
            this.ucbDiv_Lock.TabIndex = 61;
            this.ucbDiv_Lock.Text = "Sperren";
            // 
            // ucbDivBonZeilenGross
            // 
            this.ucbDivBonZeilenGross.Location = new System.Drawing.Point(325, 60);
            this.ucbDivBonZeilenGross.Name = "ucbDivBonZeilenGross";
            this.ucbDivBonZeilenGross.Size = new System.Drawing.Size(300, 20);
            this.ucbDivBonZeilenGross.TabIndex = 62;
            this.ucbDivBonZeilenGross.Text = "Bonierzeilen groß";
            // 
            // ucbDivRabatt
            // 
            this.ucbDivRabatt.Location = new System.Drawing.Point(325, 84);
            this.ucbDivRabatt.Name = "ucbDivRabatt";
            this.ucbDivRabatt.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRabatt.TabIndex = 63;
            this.ucbDivRabatt.Text = "Rabatt pro Artikel";
            // 
            // ucbDivRgDruckVerpfl
            // 
            this.ucbDivRgDruckVerpfl.Location = new System.Drawing.Point(325, 108);
            this.ucbDivRgDruckVerpfl.Name = "ucbDivRgDruckVerpfl";
            this.ucbDivRgDruckVerpfl.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRgDruckVerpfl.TabIndex = 64;
            this.ucbDivRgDruckVerpfl.Text = "Rechnungsdruck verpflichtend";
            // 
            // ucbDivRgDruckKein
            // 
            this.ucbDivRgDruckKein.Location = new System.Drawing.Point(325, 132);
            this.ucbDivRgDruckKein.Name = "ucbDivRgDruckKein";
            this.ucbDivRgDruckKein.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRgDruckKein.TabIndex = 65;
            this.ucbDivRgDruckKein.Text = "Rechnung ohne Ausdruck";
            // 
            // ucbDivRgDruckFrage
            // 
            this.ucbDivRgDruckFrage.Location = new System.Drawing.Point(325, 156);
            this.ucbDivRgDruckFrage.Name = "ucbDivRgDruckFrage";
            this.ucbDivRgDruckFrage.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRgDruckFrage.TabIndex = 66;
            this.ucbDivRgDruckFrage.Text = "Rechnungsdruck fragen";
            // 
            // ucbDivRgDruckFrageDuplikat
            // 
            this.ucbDivRgDruckFrageDuplikat.Location = new System.Drawing.Point(325, 180);
            this.ucbDivRgDruckFrageDuplikat.Name = "ucbDivRgDruckFrageDuplikat";
            this.ucbDivRgDruckFrageDuplikat.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRgDruckFrageDuplikat.TabIndex = 67;
            this.ucbDivRgDruckFrageDuplikat.Text = "Duplikat fragen";
            // 
            // ucbDivRgReKorrStornoRg
            // 
            this.ucbDivRgReKorrStornoRg.Location = new System.Drawing.Point(325, 204);
            this.ucbDivRgReKorrStornoRg.Name = "ucbDivRgReKorrStornoRg";
            this.ucbDivRgReKorrStornoRg.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRgReKorrStornoRg.TabIndex = 68;
            this.ucbDivRgReKorrStornoRg.Text = "Rechnungskorrektur mit Stornorechnung";
            // 
            // ucbDivRgProArtikel
            // 
            this.ucbDivRgProArtikel.Location = new System.Drawing.Point(325, 228);
            this.ucbDivRgProArtikel.Name = "ucbDivRgProArtikel";
            this.ucbDivRgProArtikel.Size = new System.Drawing.Size(300, 20);
            this.ucbDivRgProArtikel.TabIndex = 69;
            this.ucbDivRgProArtikel.Text = "Rechnung pro Artikel";
            // 
            // lblBedButtons
            // 
            this.lblBedButtons.AutoSize = true;
            this.lblBedButtons.Location = new System.Drawing.Point(325, 255);
            this.lblBedButtons.Name = "lblBedButtons";
            this.lblBedButtons.Text = "Bedienerbuttons";
            // 
            // xtbBedButtons
            // 
            this.xtbBedButtons.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBedButtons.Location = new System.Drawing.Point(435, 252);
            this.xtbBedButtons.MaxLength = 3;
            this.xtbBedButtons.Name = "xtbBedButtons";
            this.xtbBedButtons.Size = new System.Drawing.Size(50, 20);
            this.xtbBedButtons.TabIndex = 70;
            // 
            // ucbBedButtonsAbmelden
            // 
            this.ucbBedButtonsAbmelden.Location = new System.Drawing.Point(325, 278);
            this.ucbBedButtonsAbmelden.Name = "ucbBedButtonsAbmelden";
            this.ucbBedButtonsAbmelden.Size = new System.Drawing.Size(300, 20);
            this.ucbBedButtonsAbmelden.TabIndex = 71;
            this.ucbBedButtonsAbmelden.Text = "Nach Rechnung abmelden";
            // 
            // ucbDivTiGrStatistik
            // 
            this.ucbDivTiGrStatistik.Location = new System.Drawing.Point(640, 12);
            this.ucbDivTiGrStatistik.Name = "ucbDivTiGrStatistik";
            this.ucbDivTiGrStatistik.Size = new System.Drawing.Size(310, 20);
            this.ucbDivTiGrStatistik.TabIndex = 72;
            this.ucbDivTiGrStatistik.Text = "Tischgruppenstatistik";
            // 
            // ucbPLZ
            // 
            this.ucbPLZ.Location = new System.Drawing.Point(640, 36);
            this.ucbPLZ.Name = "ucbPLZ";
            this.ucbPLZ.Size = new System.Drawing.Size(310, 20);
            this.ucbPLZ.TabIndex = 73;
            this.ucbPLZ.Text = "Eingabe Postleitzahl";
            // 
            // ucbDivLogBonier
            // 
            this.ucbDivLogBonier.Location = new System.Drawing.Point(640, 60);
            this.ucbDivLogBonier.Name = "ucbDivLogBonier";
            this.ucbDivLogBonier.Size = new System.Drawing.Size(310, 20);
            this.ucbDivLogBonier.TabIndex = 74;
            this.ucbDivLogBonier.Text = "Logbuch Boniersystem";
            // 
            // ucbDivBedAbrPW2
            // 
            this.ucbDivBedAbrPW2.Location = new System.Drawing.Point(640, 84);
            this.ucbDivBedAbrPW2.Name = "ucbDivBedAbrPW2";
            this.ucbDivBedAbrPW2.Size = new System.Drawing.Size(310, 20);
            this.ucbDivBedAbrPW2.TabIndex = 75;
            this.ucbDivBedAbrPW2.Text = "Bedienerabrechnung mit Code";
            // 
            // ucbMixAndMatch
            // 
            this.ucbMixAndMatch.Location = new System.Drawing.Point(640, 108);
            this.ucbMixAndMatch.Name = "ucbMixAndMatch";
            this.ucbMixAndMatch.Size = new System.Drawing.Size(310, 20);
            this.ucbMixAndMatch.TabIndex = 76;
            this.ucbMixAndMatch.Text = "Mix and Match";
            // 
            // lblMixAndMatchVariante
            // 
            this.lblMixAndMatchVariante.AutoSize = true;
            this.lblMixAndMatchVariante.Location = new System.Drawing.Point(640, 135);
            this.lblMixAndMatchVariante.Name = "lblMixAndMatchVariante";
            this.lblMixAndMatchVariante.Text = "Variante";
            // 
            // xtbMixAndMatchVariante
            // 
            this.xtbMixAndMatchVariante.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbMixAndMatchVariante.Location = new System.Drawing.Point(750, 132);
            this.xtbMixAndMatchVariante.MaxLength = 2;
            this.xtbMixAndMatchVariante.Name = "xtbMixAndMatchVariante";
            this.xtbMixAndMatchVariante.Size = new System.Drawing.Size(50, 20);
            this.xtbMixAndMatchVariante.TabIndex = 77;
            // 
            // ucbZimmerbuchen
            // 
            this.ucbZimmerbuchen.Location = new System.Drawing.Point(640, 158);
            this.ucbZimmerbuchen.Name = "ucbZimmerbuchen";
            this.ucbZimmerbuchen.Size = new System.Drawing.Size(310, 20);
            this.ucbZimmerbuchen.TabIndex = 78;
            this.ucbZimmerbuchen.Text = "Zimmer buchen";
            // 
            // ucbAltersabfrage
            // 
            this.ucbAltersabfrage.Location = new System.Drawing.Point(640, 182);
            this.ucbAltersabfrage.Name = "ucbAltersabfrage";
            this.ucbAltersabfrage.Size = new System.Drawing.Size(310, 20);
            this.ucbAltersabfrage.TabIndex = 79;
            this.ucbAltersabfrage.Text = "Altersabfrage";
            // 
            // ucbQuickScan
            // 
            this.ucbQuickScan.Location = new System.Drawing.Point(640, 206);
            this.ucbQuickScan.Name = "ucbQuickScan";
            this.ucbQuickScan.Size = new System.Drawing.Size(310, 20);
            this.ucbQuickScan.TabIndex = 80;
            this.ucbQuickScan.Text = "QuickScan";
            // 
            // groupBoxTischAnsicht
            // 
            this.groupBoxTischAnsicht.Controls.Add(this.rbTischUebersicht);
            this.groupBoxTischAnsicht.Controls.Add(this.rbTischPlan);
            this.groupBoxTischAnsicht.Location = new System.Drawing.Point(10, 12);
            this.groupBoxTischAnsicht.Name = "groupBoxTischAnsicht";
            this.groupBoxTischAnsicht.Size = new System.Drawing.Size(300, 70);
            this.groupBoxTischAnsicht.TabIndex = 81;
            this.groupBoxTischAnsicht.Text = "Ansicht";
            // 
            // rbTischUebersicht
            // 
            this.rbTischUebersicht.Location = new System.Drawing.Point(8, 18);
            this.rbTischUebersicht.Name = "rbTischUebersicht";
            this.rbTischUebersicht.Size = new System.Drawing.Size(284, 20);
            this.rbTischUebersicht.TabIndex = 82;
            this.rbTischUebersicht.Text = "Tischübersicht";
            // 
            // rbTischPlan
            // 
            this.rbTischPlan.Location = new System.Drawing.Point(8, 42);
            this.rbTischPlan.Name = "rbTischPlan";
            this.rbTischPlan.Size = new System.Drawing.Size(284, 20);
            this.rbTischPlan.TabIndex = 83;
            this.rbTischPlan.Text = "Tischplan";
            // 
            // ucbTischZiPlan
            // 
            this.ucbTischZiPlan.Location = new System.Drawing.Point(10, 88);
            this.ucbTischZiPlan.Name = "ucbTischZiPlan";
            this.ucbTischZiPlan.Size = new System.Drawing.Size(300, 20);
            this.ucbTischZiPlan.TabIndex = 84;
            this.ucbTischZiPlan.Text = "Zimmerplan";
            // 
            // lblTischVorgabe
            // 
            this.lblTischVorgabe.AutoSize = true;
            this.lblTischVorgabe.Location = new System.Drawing.Point(10, 115);
            this.lblTischVorgabe.Name = "lblTischVorgabe";
            this.lblTischVorgabe.Text = "Vorgabe Tisch";
            // 
            // xtbTischVorgabe
            // 
            this.xtbTischVorgabe.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischVorgabe.Location = new System.Drawing.Point(120, 112);
            this.xtbTischVorgabe.MaxLength = 5;
            this.xtbTischVorgabe.Name = "xtbTischVorgabe";
            this.xtbTischVorgabe.Size = new System.Drawing.Size(60, 20);
            this.xtbTischVorgabe.TabIndex = 85;
            // 
            // lblTischRaeume
            // 
            this.lblTischRaeume.AutoSize = true;
            this.lblTischRaeume.Location = new System.Drawing.Point(10, 141);
            this.lblTischRaeume.Name = "lblTischRaeume";
            this.lblTischRaeume.Text = "Vorgabe Raum";
            // 
            // uComboEditorTischRaeume
            // 
            this.uComboEditorTischRaeume.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uComboEditorTischRaeume.Location = new System.Drawing.Point(120, 138);
            this.uComboEditorTischRaeume.Name = "uComboEditorTischRaeume";
            this.uComboEditorTischRaeume.Size = new System.Drawing.Size(180, 21);
            this.uComboEditorTischRaeume.TabIndex = 86;
            // 
            // ucbTischEingUeberspr
            // 
            this.ucbTischEingUeberspr.Location = new System.Drawing.Point(10, 164);
            this.ucbTischEingUeberspr.Name = "ucbTischEingUeberspr";
            this.ucbTischEingUeberspr.Size = new System.Drawing.Size(300, 20);
            this.ucbTischEingUeberspr.TabIndex = 87;
            this.ucbTischEingUeberspr.Text = "Tischeingabe überspringen";
            // 
            // ucbTischGleichZimmer
            // 
            this.ucbTischGleichZimmer.Location = new System.Drawing.Point(10, 188);
            this.ucbTischGleichZimmer.Name = "ucbTischGleichZimmer";
            this.ucbTischGleichZimmer.Size = new System.Drawing.Size(300, 20);
            this.ucbTischGleichZimmer.TabIndex = 88;
            this.ucbTischGleichZimmer.Text = "Tisch gleich Zimmer";
            // 
            // ucbTischZuordnTiZi
            // 
            this.ucbTischZuordnTiZi.Location = new System.Drawing.Point(10, 212);
            this.ucbTischZuordnTiZi.Name = "ucbTischZuordnTiZi";
            this.ucbTischZuordnTiZi.Size = new System.Drawing.Size(300, 20);
            this.ucbTischZuordnTiZi.TabIndex = 89;
            this.ucbTischZuordnTiZi.Text = "Tisch dem Zimmer zuordnen";
            // 
            // ucbTischZuordnZiTi
            // 
            this.ucbTischZuordnZiTi.Location = new System.Drawing.Point(10, 236);
            this.ucbTischZuordnZiTi.Name = "ucbTischZuordnZiTi";
            this.ucbTischZuordnZiTi.Size = new System.Drawing.Size(300, 20);
            this.ucbTischZuordnZiTi.TabIndex = 90;
            this.ucbTischZuordnZiTi.Text = "Zimmer dem Tisch zuordnen";
            // 
            // ucbTischGleichZimmerTischeingabe
            // 
            this.ucbTischGleichZimmerTischeingabe.Location = new System.Drawing.Point(10, 260);
            this.ucbTischGleichZimmerTischeingabe.Name = "ucbTischGleichZimmerTischeingabe";
            this.ucbTischGleichZimmerTischeingabe.Size = new System.Drawing.Size(300, 20);
            this.ucbTischGleichZimmerTischeingabe.TabIndex = 91;
            this.ucbTischGleichZimmerTischeingabe.Text = "Tischeingabe bei Tisch gleich Zimmer";
            // 
            // lblTischFarbAend
            // 
            this.lblTischFarbAend.AutoSize = true;
            this.lblTischFarbAend.Location = new System.Drawing.Point(10, 287);
            this.lblTischFarbAend.Name = "lblTischFarbAend";
            this.lblTischFarbAend.Text = "Farbe ändern nach";
            // 
            // xtbTischFarbAend
            // 
            this.xtbTischFarbAend.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischFarbAend.Location = new System.Drawing.Point(170, 284);
            this.xtbTischFarbAend.MaxLength = 3;
            this.xtbTischFarbAend.Name = "xtbTischFarbAend";
            this.xtbTischFarbAend.Size = new System.Drawing.Size(50, 20);
            this.xtbTischFarbAend.TabIndex = 92;
            // 
            // lblTischVerlassenMin
            // 
            this.lblTischVerlassenMin.AutoSize = true;
            this.lblTischVerlassenMin.Location = new System.Drawing.Point(10, 313);
            this.lblTischVerlassenMin.Name = "lblTischVerlassenMin";
            this.lblTischVerlassenMin.Text = "Tisch verlassen nach";
            // 
            // xtbTischVerlassenMin
            // 
            this.xtbTischVerlassenMin.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischVerlassenMin.Location = new System.Drawing.Point(170, 310);
            this.xtbTischVerlassenMin.MaxLength = 3;
            this.xtbTischVerlassenMin.Name = "xtbTischVerlassenMin";
            this.xtbTischVerlassenMin.Size = new System.Drawing.Size(50, 20);
            this.xtbTischVerlassenMin.TabIndex = 93;
            // 
            // ucbTischAutomLoeschen
            // 
            this.ucbTischAutomLoeschen.Location = new System.Drawing.Point(10, 336);
            this.ucbTischAutomLoeschen.Name = "ucbTischAutomLoeschen";
            this.ucbTischAutomLoeschen.Size = new System.Drawing.Size(300, 20);
            this.ucbTischAutomLoeschen.TabIndex = 94;
            this.ucbTischAutomLoeschen.Text = "Tisch automatisch löschen";
            // 
            // lblTischBedAbmeldenMin
            // 
            this.lblTischBedAbmeldenMin.AutoSize = true;
            this.lblTischBedAbmeldenMin.Location = new System.Drawing.Point(10, 363);
            this.lblTischBedAbmeldenMin.Name = "lblTischBedAbmeldenMin";
            this.lblTischBedAbmeldenMin.Text = "Bediener abmelden nach";
            // 
            // xtbTischBedAbmeldenMin
            // 
            this.xtbTischBedAbmeldenMin.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischBedAbmeldenMin.Location = new System.Drawing.Point(170, 360);
            this.xtbTischBedAbmeldenMin.MaxLength = 3;
            this.xtbTischBedAbmeldenMin.Name = "xtbTischBedAbmeldenMin";
            this.xtbTischBedAbmeldenMin.Size = new System.Drawing.Size(50, 20);
            this.xtbTischBedAbmeldenMin.TabIndex = 95;
            // 
            // lblTischAusnahmen
            // 
            this.lblTischAusnahmen.AutoSize = true;
            this.lblTischAusnahmen.Location = new System.Drawing.Point(325, 15);
            this.lblTischAusnahmen.Name = "lblTischAusnahmen";
            this.lblTischAusnahmen.Text = "Tischausnahmen von / bis";
            // 
            // xtbTischAusnahmeVon1
            // 
            this.xtbTischAusnahmeVon1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeVon1.Location = new System.Drawing.Point(325, 38);
            this.xtbTischAusnahmeVon1.MaxLength = 5;
            this.xtbTischAusnahmeVon1.Name = "xtbTischAusnahmeVon1";
            this.xtbTischAusnahmeVon1.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeVon1.TabIndex = 96;
            // 
            // xtbTischAusnahmeBis1
            // 
            this.xtbTischAusnahmeBis1.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeBis1.Location = new System.Drawing.Point(395, 38);
            this.xtbTischAusnahmeBis1.MaxLength = 5;
            this.xtbTischAusnahmeBis1.Name = "xtbTischAusnahmeBis1";
            this.xtbTischAusnahmeBis1.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeBis1.TabIndex = 97;
            // 
            // xtbTischAusnahmeVon2
            // 
            this.xtbTischAusnahmeVon2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeVon2.Location = new System.Drawing.Point(325, 64);
            this.xtbTischAusnahmeVon2.MaxLength = 5;
            this.xtbTischAusnahmeVon2.Name = "xtbTischAusnahmeVon2";
            this.xtbTischAusnahmeVon2.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeVon2.TabIndex = 98;
            // 
            // xtbTischAusnahmeBis2
            // 
            this.xtbTischAusnahmeBis2.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeBis2.Location = new System.Drawing.Point(395, 64);
            this.xtbTischAusnahmeBis2.MaxLength = 5;
            this.xtbTischAusnahmeBis2.Name = "xtbTischAusnahmeBis2";
            this.xtbTischAusnahmeBis2.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeBis2.TabIndex = 99;
            // 
            // xtbTischAusnahmeVon3
            // 
            this.xtbTischAusnahmeVon3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeVon3.Location = new System.Drawing.Point(325, 90);
            this.xtbTischAusnahmeVon3.MaxLength = 5;
            this.xtbTischAusnahmeVon3.Name = "xtbTischAusnahmeVon3";
            this.xtbTischAusnahmeVon3.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeVon3.TabIndex = 100;
            // 
            // xtbTischAusnahmeBis3
            // 
            this.xtbTischAusnahmeBis3.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeBis3.Location = new System.Drawing.Point(395, 90);
            this.xtbTischAusnahmeBis3.MaxLength = 5;
            this.xtbTischAusnahmeBis3.Name = "xtbTischAusnahmeBis3";
            this.xtbTischAusnahmeBis3.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeBis3.TabIndex = 101;
            // 
            // xtbTischAusnahmeVon4
            // 
            this.xtbTischAusnahmeVon4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeVon4.Location = new System.Drawing.Point(325, 116);
            this.xtbTischAusnahmeVon4.MaxLength = 5;
            this.xtbTischAusnahmeVon4.Name = "xtbTischAusnahmeVon4";
            this.xtbTischAusnahmeVon4.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeVon4.TabIndex = 102;
            // 
            // xtbTischAusnahmeBis4
            // 
            this.xtbTischAusnahmeBis4.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTischAusnahmeBis4.Location = new System.Drawing.Point(395, 116);
            this.xtbTischAusnahmeBis4.MaxLength = 5;
            this.xtbTischAusnahmeBis4.Name = "xtbTischAusnahmeBis4";
            this.xtbTischAusnahmeBis4.Size = new System.Drawing.Size(60, 20);
            this.xtbTischAusnahmeBis4.TabIndex = 103;
            // 
            // lblTischErlaubteRaeume
            // 
            this.lblTischErlaubteRaeume.AutoSize = true;
            this.lblTischErlaubteRaeume.Location = new System.Drawing.Point(640, 15);
            this.lblTischErlaubteRaeume.Name = "lblTischErlaubteRaeume";
            this.lblTischErlaubteRaeume.Text = "Erlaubte Räume";
            // 
            // ulvTischRaeume
            // 
            this.ulvTischRaeume.Location = new System.Drawing.Point(640, 34);
            this.ulvTischRaeume.Name = "ulvTischRaeume";
            this.ulvTischRaeume.Size = new System.Drawing.Size(300, 220);
            this.ulvTischRaeume.TabIndex = 104;
            this.ulvTischRaeume.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
            this.ulvTischRaeume.ViewSettingsList.MultiColumn = false;
            // 
            // lblTischErlaubteTiGruppen
            // 
            this.lblTischErlaubteTiGruppen.AutoSize = true;
            this.lblTischErlaubteTiGruppen.Location = new System.Drawing.Point(640, 267);
            this.lblTischErlaubteTiGruppen.Name = "lblTischErlaubteTiGruppen";
            this.lblTischErlaubteTiGruppen.Text = "Erlaubte Tischgruppen";
            // 
            // ulvTischTiGruppen
            // 
            this.ulvTischTiGruppen.Location = new System.Drawing.Point(640, 286);
            this.ulvTischTiGruppen.Name = "ulvTischTiGruppen";
            this.ulvTischTiGruppen.Size = new System.Drawing.Size(300, 220);
            this.ulvTischTiGruppen.TabIndex = 105;
            this.ulvTischTiGruppen.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
            this.ulvTischTiGruppen.ViewSettingsList.MultiColumn = false;
            // 
            // ucbFormZwRgMgKZ
            // 
            this.ucbFormZwRgMgKZ.Location = new System.Drawing.Point(10, 12);
            this.ucbFormZwRgMgKZ.Name = "ucbFormZwRgMgKZ";
            this.ucbFormZwRgMgKZ.Size = new System.Drawing.Size(300, 20);
            this.ucbFormZwRgMgKZ.TabIndex = 106;
            this.ucbFormZwRgMgKZ.Text = "Zwischenrechnung Mengenkennzeichen";
            // 
            // ucbFormKommAufBon
            // 
            this.ucbFormKommAufBon.Location = new System.Drawing.Point(10, 36);
            this.ucbFormKommAufBon.Name = "ucbFormKommAufBon";
            this.ucbFormKommAufBon.Size = new System.Drawing.Size(300, 20);
            this.ucbFormKommAufBon.TabIndex = 107;
            this.ucbFormKommAufBon.Text = "Kommentar auf Bon";
            // 
            // ucbFormBonStErl
            // 
            this.ucbFormBonStErl.Location = new System.Drawing.Point(10, 60);
            this.ucbFormBonStErl.Name = "ucbFormBonStErl";
            this.ucbFormBonStErl.Size = new System.Drawing.Size(300, 20);
            this.ucbFormBonStErl.TabIndex = 108;
            this.ucbFormBonStErl.Text = "Bonsteuerung erlaubt";
            // 
            // ucbFormBonStErlNurChef
            // 
            this.ucbFormBonStErlNurChef.Location = new System.Drawing.Point(10, 84);
            this.ucbFormBonStErlNurChef.Name = "ucbFormBonStErlNurChef";
            this.ucbFormBonStErlNurChef.Size = new System.Drawing.Size(300, 20);
            this.ucbFormBonStErlNurChef.TabIndex = 109;
            this.ucbFormBonStErlNurChef.Text = "Bonsteuerung nur Chef";
            // 
            // ucbFormKDispNurGang1sofort
            // 
            this.ucbFormKDispNurGang1sofort.Location = new System.Drawing.Point(10, 108);
            this.ucbFormKDispNurGang1sofort.Name = "ucbFormKDispNurGang1sofort";
            this.ucbFormKDispNurGang1sofort.Size = new System.Drawing.Size(300, 20);
            this.ucbFormKDispNurGang1sofort.TabIndex = 110;
            this.ucbFormKDispNurGang1sofort.Text = "Küchendisplay nur Gang 1 sofort";
            // 
            // ucbFormTgBez
            // 
            this.ucbFormTgBez.Location = new System.Drawing.Point(10, 132);
            this.ucbFormTgBez.Name = "ucbFormTgBez";
            this.ucbFormTgBez.Size = new System.Drawing.Size(300, 20);
            this.ucbFormTgBez.TabIndex = 111;
            this.ucbFormTgBez.Text = "Tischgruppe auf Report";
            // 
            // ucbFormA4
            // 
            this.ucbFormA4.Location = new System.Drawing.Point(10, 156);
            this.ucbFormA4.Name = "ucbFormA4";
            this.ucbFormA4.Size = new System.Drawing.Size(300, 20);
            this.ucbFormA4.TabIndex = 112;
            this.ucbFormA4.Text = "Ausgabe A4";
            // 
            // lblFormLetzteOfflKop
            // 
            this.lblFormLetzteOfflKop.AutoSize = true;
            this.lblFormLetzteOfflKop.Location = new System.Drawing.Point(10, 183);
            this.lblFormLetzteOfflKop.Name = "lblFormLetzteOfflKop";
            this.lblFormLetzteOfflKop.Text = "Letzte Offline-Kopie";
            // 
            // udtFormLetzteOfflKop
            // 
            this.udtFormLetzteOfflKop.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.udtFormLetzteOfflKop.Location = new System.Drawing.Point(140, 180);
            this.udtFormLetzteOfflKop.Name = "udtFormLetzteOfflKop";
            this.udtFormLetzteOfflKop.Size = new System.Drawing.Size(110, 20);
            this.udtFormLetzteOfflKop.TabIndex = 113;
            // 
            // lblFormPfadCrw
            // 
            this.lblFormPfadCrw.AutoSize = true;
            this.lblFormPfadCrw.Location = new System.Drawing.Point(10, 209);
            this.lblFormPfadCrw.Name = "lblFormPfadCrw";
            this.lblFormPfadCrw.Text = "Pfad Reports";
            // 
            // tbFormPfadCrw
            // 
            this.tbFormPfadCrw.Location = new System.Drawing.Point(140, 206);
            this.tbFormPfadCrw.Name = "tbFormPfadCrw";
            this.tbFormPfadCrw.Size = new System.Drawing.Size(170, 20);
            this.tbFormPfadCrw.TabIndex = 114;
            // 
            // lblFormBonsParken1
            // 
            this.lblFormBonsParken1.AutoSize = true;
            this.lblFormBonsParken1.Location = new System.Drawing.Point(10, 235);
            this.lblFormBonsParken1.Name = "lblFormBonsParken1";
            this.lblFormBonsParken1.Text = "Parken Drucker 1";
            // 
            // tbFormBonsParken1
            // 
            this.tbFormBonsParken1.Location = new System.Drawing.Point(140, 232);
            this.tbFormBonsParken1.Name = "tbFormBonsParken1";
            this.tbFormBonsParken1.Size = new System.Drawing.Size(80, 20);
            this.tbFormBonsParken1.TabIndex = 115;
            // 
            // lblFormBonsParkenBez1
            // 
            this.lblFormBonsParkenBez1.AutoSize = true;
            this.lblFormBonsParkenBez1.Location = new System.Drawing.Point(10, 261);
            this.lblFormBonsParkenBez1.Name = "lblFormBonsParkenBez1";
            this.lblFormBonsParkenBez1.Text = "Bezeichnung 1";
            // 
            // tbFormBonsParkenBez1
            // 
            this.tbFormBonsParkenBez1.Location = new System.Drawing.Point(140, 258);
            this.tbFormBonsParkenBez1.Name = "tbFormBonsParkenBez1";
            this.tbFormBonsParkenBez1.Size = new System.Drawing.Size(170, 20);
            this.tbFormBonsParkenBez1.TabIndex = 116;
            // 
            // lblFormBonsParken2
            // 
            this.lblFormBonsParken2.AutoSize = true;
            this.lblFormBonsParken2.Location = new System.Drawing.Point(10, 287);
            this.lblFormBonsParken2.Name = "lblFormBonsParken2";
            this.lblFormBonsParken2.Text = "Parken Drucker 2";
            // 
            // tbFormBonsParken2
            // 
            this.tbFormBonsParken2.Location = new System.Drawing.Point(140, 284);
            this.tbFormBonsParken2.Name = "tbFormBonsParken2";
            this.tbFormBonsParken2.Size = new System.Drawing.Size(80, 20);
            this.tbFormBonsParken2.TabIndex = 117;
            // 
            // lblFormBonsParkenBez2
            // 
            this.lblFormBonsParkenBez2.AutoSize = true;
            this.lblFormBonsParkenBez2.Location = new System.Drawing.Point(10, 313);
            this.lblFormBonsParkenBez2.Name = "lblFormBonsParkenBez2";
            this.lblFormBonsParkenBez2.Text = "Bezeichnung 2";
            // 
            // tbFormBonsParkenBez2
            // 
            this.tbFormBonsParkenBez2.Location = new System.Drawing.Point(140, 310);
            this.tbFormBonsParkenBez2.Name = "tbFormBonsParkenBez2";
            this.tbFormBonsParkenBez2.Size = new System.Drawing.Size(170, 20);
            this.tbFormBonsParkenBez2.TabIndex = 118;
            // 
            // lblBonierLimitKZ
            // 
            this.lblBonierLimitKZ.AutoSize = true;
            this.lblBonierLimitKZ.Location = new System.Drawing.Point(325, 15);
            this.lblBonierLimitKZ.Name = "lblBonierLimitKZ";
            this.lblBonierLimitKZ.Text = "Limit Kennzeichen";
            // 
            // xtbBonierLimitKZ
            // 
            this.xtbBonierLimitKZ.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbBonierLimitKZ.Location = new System.Drawing.Point(455, 12);
            this.xtbBonierLimitKZ.MaxLength = 1;
            this.xtbBonierLimitKZ.Name = "xtbBonierLimitKZ";
            this.xtbBonierLimitKZ.Size = new System.Drawing.Size(40, 20);
            this.xtbBonierLimitKZ.TabIndex = 119;
            // 
            // lblBonierLimitMenge
            // 
            this.lblBonierLimitMenge.AutoSize = true;
            this.lblBonierLimitMenge.Location = new System.Drawing.Point(325, 41);
            this.lblBonierLimitMenge.Name = "lblBonierLimitMenge";
            this.lblBonierLimitMenge.Text = "Limit Menge";
            // 
            // xtbBonierLimitMenge
            // 
            this.xtbBonierLimitMenge.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBonierLimitMenge.Location = new System.Drawing.Point(455, 38);
            this.xtbBonierLimitMenge.MaxLength = 5;
            this.xtbBonierLimitMenge.Name = "xtbBonierLimitMenge";
            this.xtbBonierLimitMenge.Size = new System.Drawing.Size(60, 20);
            this.xtbBonierLimitMenge.TabIndex = 120;
            // 
            // lblBonierLimitTischVon
            // 
            this.lblBonierLimitTischVon.AutoSize = true;
            this.lblBonierLimitTischVon.Location = new System.Drawing.Point(325, 67);
            this.lblBonierLimitTischVon.Name = "lblBonierLimitTischVon";
            this.lblBonierLimitTischVon.Text = "Ausnahme Tisch von";
            // 
            // xtbBonierLimitTischVon
            // 
            this.xtbBonierLimitTischVon.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBonierLimitTischVon.Location = new System.Drawing.Point(455, 64);
            this.xtbBonierLimitTischVon.MaxLength = 5;
            this.xtbBonierLimitTischVon.Name = "xtbBonierLimitTischVon";
            this.xtbBonierLimitTischVon.Size = new System.Drawing.Size(60, 20);
            this.xtbBonierLimitTischVon.TabIndex = 121;
            // 
            // lblBonierLimitTischBis
            // 
            this.lblBonierLimitTischBis.AutoSize = true;
            this.lblBonierLimitTischBis.Location = new System.Drawing.Point(325, 93);
            this.lblBonierLimitTischBis.Name = "lblBonierLimitTischBis";
            this.lblBonierLimitTischBis.Text = "Ausnahme Tisch bis";
            // 
            // xtbBonierLimitTischBis
            // 
            this.xtbBonierLimitTischBis.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbBonierLimitTischBis.Location = new System.Drawing.Point(455, 90);
            this.xtbBonierLimitTischBis.MaxLength = 5;
            this.xtbBonierLimitTischBis.Name = "xtbBonierLimitTischBis";
            this.xtbBonierLimitTischBis.Size = new System.Drawing.Size(60, 20);
            this.xtbBonierLimitTischBis.TabIndex = 122;
            // 
            // btnFormDruckerSeiteneinzug
            // 
            this.btnFormDruckerSeiteneinzug.Location = new System.Drawing.Point(325, 116);
            this.btnFormDruckerSeiteneinzug.Name = "btnFormDruckerSeiteneinzug";
            this.btnFormDruckerSeiteneinzug.Size = new System.Drawing.Size(200, 26);
            this.btnFormDruckerSeiteneinzug.TabIndex = 123;
            this.btnFormDruckerSeiteneinzug.Text = "Drucker Seiteneinzug";
            this.btnFormDruckerSeiteneinzug.UseVisualStyleBackColor = true;
            // 
            // btnFormDruckerAlias
            // 
            this.btnFormDruckerAlias.Location = new System.Drawing.Point(325, 146);
            this.btnFormDruckerAlias.Name = "btnFormDruckerAlias";
            this.btnFormDruckerAlias.Size = new System.Drawing.Size(200, 26);
            this.btnFormDruckerAlias.TabIndex = 124;
            this.btnFormDruckerAlias.Text = "Drucker Aliase";
            this.btnFormDruckerAlias.UseVisualStyleBackColor = true;
            // 
            // btnFormDruckerErsatz
            // 
            this.btnFormDruckerErsatz.Location = new System.Drawing.Point(325, 176);
            this.btnFormDruckerErsatz.Name = "btnFormDruckerErsatz";
            this.btnFormDruckerErsatz.Size = new System.Drawing.Size(200, 26);
            this.btnFormDruckerErsatz.TabIndex = 125;
            this.btnFormDruckerErsatz.Text = "Ersatzdrucker";
            this.btnFormDruckerErsatz.UseVisualStyleBackColor = true;
            // 
            // btnFormDruckerIP
            // 
            this.btnFormDruckerIP.Location = new System.Drawing.Point(325, 206);
            this.btnFormDruckerIP.Name = "btnFormDruckerIP";
            this.btnFormDruckerIP.Size = new System.Drawing.Size(200, 26);
            this.btnFormDruckerIP.TabIndex = 126;
            this.btnFormDruckerIP.Text = "Drucker IP";
            this.btnFormDruckerIP.UseVisualStyleBackColor = true;
            // 
            // lblFormBonStKop
            // 
            this.lblFormBonStKop.AutoSize = true;
            this.lblFormBonStKop.Location = new System.Drawing.Point(640, 15);
            this.lblFormBonStKop.Name = "lblFormBonStKop";
            this.lblFormBonStKop.Text = "Bonsteuerung kopieren";
            // 
            // xtbFormBonStKop
            // 
            this.xtbFormBonStKop.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbFormBonStKop.Location = new System.Drawing.Point(790, 12);
            this.xtbFormBonStKop.MaxLength = 1;
            this.xtbFormBonStKop.Name = "xtbFormBonStKop";
            this.xtbFormBonStKop.Size = new System.Drawing.Size(40, 20);
            this.xtbFormBonStKop.TabIndex = 127;
            // 
            // uGroupBoxBonSt
            // 
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonSt);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStTiGr);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStLa);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStSc);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr1);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_1);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_1);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_1);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_1);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr2);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_2);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_2);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_2);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_2);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr3);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_3);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_3);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_3);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_3);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr4);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_4);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_4);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_4);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_4);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr5);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_5);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_5);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_5);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_5);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr6);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_6);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_6);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_6);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_6);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr7);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_7);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_7);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_7);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_7);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr8);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_8);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_8);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_8);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_8);
            this.uGroupBoxBonSt.Controls.Add(this.lblFormBonStNr9);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonSt_9);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStTiGr_9);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStLa_9);
            this.uGroupBoxBonSt.Controls.Add(this.tbFormBonStSc_9);
            this.uGroupBoxBonSt.Location = new System.Drawing.Point(640, 38);
            this.uGroupBoxBonSt.Name = "uGroupBoxBonSt";
            this.uGroupBoxBonSt.Size = new System.Drawing.Size(310, 300);
            this.uGroupBoxBonSt.TabIndex = 128;
            this.uGroupBoxBonSt.Text = "Bonsteuerung";
            // 
            // lblFormBonSt
            // 
            this.lblFormBonSt.AutoSize = true;
            this.lblFormBonSt.Location = new System.Drawing.Point(28, 17);
            this.lblFormBonSt.Name = "lblFormBonSt";
            this.lblFormBonSt.Text = "Bezeichnung";
            // 
            // lblFormBonStTiGr
            // 
            this.lblFormBonStTiGr.AutoSize = true;
            this.lblFormBonStTiGr.Location = new System.Drawing.Point(150, 17);
            this.lblFormBonStTiGr.Name = "lblFormBonStTiGr";
            this.lblFormBonStTiGr.Text = "TiGr";
            // 
            // lblFormBonStLa
            // 
            this.lblFormBonStLa.AutoSize = true;
            this.lblFormBonStLa.Location = new System.Drawing.Point(200, 17);
            this.lblFormBonStLa.Name = "lblFormBonStLa";
            this.lblFormBonStLa.Text = "Lager";
            // 
            // lblFormBonStSc
            // 
            this.lblFormBonStSc.AutoSize = true;
            this.lblFormBonStSc.Location = new System.Drawing.Point(250, 17);
            this.lblFormBonStSc.Name = "lblFormBonStSc";
            this.lblFormBonStSc.Text = "Kredit";
            // 
            // lblFormBonStNr1
            // 
            this.lblFormBonStNr1.AutoSize = true;
            this.lblFormBonStNr1.Location = new System.Drawing.Point(8, 39);
            this.lblFormBonStNr1.Name = "lblFormBonStNr1";
            this.lblFormBonStNr1.Text = "1";
            // 
            // tbFormBonSt_1
            // 
            this.tbFormBonSt_1.Location = new System.Drawing.Point(28, 36);
            this.tbFormBonSt_1.MaxLength = 20;
            this.tbFormBonSt_1.Name = "tbFormBonSt_1";
            this.tbFormBonSt_1.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_1.TabIndex = 129;
            // 
            // tbFormBonStTiGr_1
            // 
            this.tbFormBonStTiGr_1.Location = new System.Drawing.Point(150, 36);
            this.tbFormBonStTiGr_1.MaxLength = 3;
            this.tbFormBonStTiGr_1.Name = "tbFormBonStTiGr_1";
            this.tbFormBonStTiGr_1.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_1.TabIndex = 130;
            // 
            // tbFormBonStLa_1
            // 
            this.tbFormBonStLa_1.Location = new System.Drawing.Point(200, 36);
            this.tbFormBonStLa_1.MaxLength = 3;
            this.tbFormBonStLa_1.Name = "tbFormBonStLa_1";
            this.tbFormBonStLa_1.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_1.TabIndex = 131;
            // 
            // tbFormBonStSc_1
            // 
            this.tbFormBonStSc_1.Location = new System.Drawing.Point(250, 36);
            this.tbFormBonStSc_1.MaxLength = 3;
            this.tbFormBonStSc_1.Name = "tbFormBonStSc_1";
            this.tbFormBonStSc_1.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_1.TabIndex = 132;
            // 
            // lblFormBonStNr2
            // 
            this.lblFormBonStNr2.AutoSize = true;
            this.lblFormBonStNr2.Location = new System.Drawing.Point(8, 67);
            this.lblFormBonStNr2.Name = "lblFormBonStNr2";
            this.lblFormBonStNr2.Text = "2";
            // 
            // tbFormBonSt_2
            // 
            this.tbFormBonSt_2.Location = new System.Drawing.Point(28, 64);
            this.tbFormBonSt_2.MaxLength = 20;
            this.tbFormBonSt_2.Name = "tbFormBonSt_2";
            this.tbFormBonSt_2.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_2.TabIndex = 133;
            // 
            // tbFormBonStTiGr_2
            // 
            this.tbFormBonStTiGr_2.Location = new System.Drawing.Point(150, 64);
            this.tbFormBonStTiGr_2.MaxLength = 3;
            this.tbFormBonStTiGr_2.Name = "tbFormBonStTiGr_2";
            this.tbFormBonStTiGr_2.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_2.TabIndex = 134;
            // 
            // tbFormBonStLa_2
            // 
            this.tbFormBonStLa_2.Location = new System.Drawing.Point(200, 64);
            this.tbFormBonStLa_2.MaxLength = 3;
            this.tbFormBonStLa_2.Name = "tbFormBonStLa_2";
            this.tbFormBonStLa_2.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_2.TabIndex = 135;
            // 
            // tbFormBonStSc_2
            // 
            this.tbFormBonStSc_2.Location = new System.Drawing.Point(250, 64);
            this.tbFormBonStSc_2.MaxLength = 3;
            this.tbFormBonStSc_2.Name = "tbFormBonStSc_2";
            this.tbFormBonStSc_2.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_2.TabIndex = 136;
            // 
            // lblFormBonStNr3
            // 
            this.lblFormBonStNr3.AutoSize = true;
            this.lblFormBonStNr3.Location = new System.Drawing.Point(8, 95);
            this.lblFormBonStNr3.Name = "lblFormBonStNr3";
            this.lblFormBonStNr3.Text = "3";
            // 
            // tbFormBonSt_3
            // 
            this.tbFormBonSt_3.Location = new System.Drawing.Point(28, 92);
            this.tbFormBonSt_3.MaxLength = 20;
            this.tbFormBonSt_3.Name = "tbFormBonSt_3";
            this.tbFormBonSt_3.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_3.TabIndex = 137;
            // 
            // tbFormBonStTiGr_3
            // 
            this.tbFormBonStTiGr_3.Location = new System.Drawing.Point(150, 92);
            this.tbFormBonStTiGr_3.MaxLength = 3;
            this.tbFormBonStTiGr_3.Name = "tbFormBonStTiGr_3";
            this.tbFormBonStTiGr_3.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_3.TabIndex = 138;
            // 
            // tbFormBonStLa_3
            // 
            this.tbFormBonStLa_3.Location = new System.Drawing.Point(200, 92);
            this.tbFormBonStLa_3.MaxLength = 3;
            this.tbFormBonStLa_3.Name = "tbFormBonStLa_3";
            this.tbFormBonStLa_3.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_3.TabIndex = 139;
            // 
            // tbFormBonStSc_3
            // 
            this.tbFormBonStSc_3.Location = new System.Drawing.Point(250, 92);
            this.tbFormBonStSc_3.MaxLength = 3;
            this.tbFormBonStSc_3.Name = "tbFormBonStSc_3";
            this.tbFormBonStSc_3.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_3.TabIndex = 140;
            // 
            // lblFormBonStNr4
            // 
            this.lblFormBonStNr4.AutoSize = true;
            this.lblFormBonStNr4.Location = new System.Drawing.Point(8, 123);
            this.lblFormBonStNr4.Name = "lblFormBonStNr4";
            this.lblFormBonStNr4.Text = "4";
            // 
            // tbFormBonSt_4
            // 
            this.tbFormBonSt_4.Location = new System.Drawing.Point(28, 120);
            this.tbFormBonSt_4.MaxLength = 20;
            this.tbFormBonSt_4.Name = "tbFormBonSt_4";
            this.tbFormBonSt_4.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_4.TabIndex = 141;
            // 
            // tbFormBonStTiGr_4
            // 
            this.tbFormBonStTiGr_4.Location = new System.Drawing.Point(150, 120);
            this.tbFormBonStTiGr_4.MaxLength = 3;
            this.tbFormBonStTiGr_4.Name = "tbFormBonStTiGr_4";
            this.tbFormBonStTiGr_4.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_4.TabIndex = 142;
            // 
            // tbFormBonStLa_4
            // 
            this.tbFormBonStLa_4.Location = new System.Drawing.Point(200, 120);
            this.tbFormBonStLa_4.MaxLength = 3;
            this.tbFormBonStLa_4.Name = "tbFormBonStLa_4";
            this.tbFormBonStLa_4.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_4.TabIndex = 143;
            // 
            // tbFormBonStSc_4
            // 
            this.tbFormBonStSc_4.Location = new System.Drawing.Point(250, 120);
            this.tbFormBonStSc_4.MaxLength = 3;
            this.tbFormBonStSc_4.Name = "tbFormBonStSc_4";
            this.tbFormBonStSc_4.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_4.TabIndex = 144;
            // 
            // lblFormBonStNr5
            // 
            this.lblFormBonStNr5.AutoSize = true;
            this.lblFormBonStNr5.Location = new System.Drawing.Point(8, 151);
            this.lblFormBonStNr5.Name = "lblFormBonStNr5";
            this.lblFormBonStNr5.Text = "5";
            // 
            // tbFormBonSt_5
            // 
            this.tbFormBonSt_5.Location = new System.Drawing.Point(28, 148);
            this.tbFormBonSt_5.MaxLength = 20;
            this.tbFormBonSt_5.Name = "tbFormBonSt_5";
            this.tbFormBonSt_5.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_5.TabIndex = 145;
            // 
            // tbFormBonStTiGr_5
            // 
            this.tbFormBonStTiGr_5.Location = new System.Drawing.Point(150, 148);
            this.tbFormBonStTiGr_5.MaxLength = 3;
            this.tbFormBonStTiGr_5.Name = "tbFormBonStTiGr_5";
            this.tbFormBonStTiGr_5.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_5.TabIndex = 146;
            // 
            // tbFormBonStLa_5
            // 
            this.tbFormBonStLa_5.Location = new System.Drawing.Point(200, 148);
            this.tbFormBonStLa_5.MaxLength = 3;
            this.tbFormBonStLa_5.Name = "tbFormBonStLa_5";
            this.tbFormBonStLa_5.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_5.TabIndex = 147;
            // 
            // tbFormBonStSc_5
            // 
            this.tbFormBonStSc_5.Location = new System.Drawing.Point(250, 148);
            this.tbFormBonStSc_5.MaxLength = 3;
            this.tbFormBonStSc_5.Name = "tbFormBonStSc_5";
            this.tbFormBonStSc_5.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_5.TabIndex = 148;
            // 
            // lblFormBonStNr6
            // 
            this.lblFormBonStNr6.AutoSize = true;
            this.lblFormBonStNr6.Location = new System.Drawing.Point(8, 179);
            this.lblFormBonStNr6.Name = "lblFormBonStNr6";
            this.lblFormBonStNr6.Text = "6";
            // 
            // tbFormBonSt_6
            // 
            this.tbFormBonSt_6.Location = new System.Drawing.Point(28, 176);
            this.tbFormBonSt_6.MaxLength = 20;
            this.tbFormBonSt_6.Name = "tbFormBonSt_6";
            this.tbFormBonSt_6.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_6.TabIndex = 149;
            // 
            // tbFormBonStTiGr_6
            // 
            this.tbFormBonStTiGr_6.Location = new System.Drawing.Point(150, 176);
            this.tbFormBonStTiGr_6.MaxLength = 3;
            this.tbFormBonStTiGr_6.Name = "tbFormBonStTiGr_6";
            this.tbFormBonStTiGr_6.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_6.TabIndex = 150;
            // 
            // tbFormBonStLa_6
            // 
            this.tbFormBonStLa_6.Location = new System.Drawing.Point(200, 176);
            this.tbFormBonStLa_6.MaxLength = 3;
            this.tbFormBonStLa_6.Name = "tbFormBonStLa_6";
            this.tbFormBonStLa_6.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_6.TabIndex = 151;
            // 
            // tbFormBonStSc_6
            // 
            this.tbFormBonStSc_6.Location = new System.Drawing.Point(250, 176);
            this.tbFormBonStSc_6.MaxLength = 3;
            this.tbFormBonStSc_6.Name = "tbFormBonStSc_6";
            this.tbFormBonStSc_6.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_6.TabIndex = 152;
            // 
            // lblFormBonStNr7
            // 
            this.lblFormBonStNr7.AutoSize = true;
            this.lblFormBonStNr7.Location = new System.Drawing.Point(8, 207);
            this.lblFormBonStNr7.Name = "lblFormBonStNr7";
            this.lblFormBonStNr7.Text = "7";
            // 
            // tbFormBonSt_7
            // 
            this.tbFormBonSt_7.Location = new System.Drawing.Point(28, 204);
            this.tbFormBonSt_7.MaxLength = 20;
            this.tbFormBonSt_7.Name = "tbFormBonSt_7";
            this.tbFormBonSt_7.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_7.TabIndex = 153;
            // 
            // tbFormBonStTiGr_7
            // 
            this.tbFormBonStTiGr_7.Location = new System.Drawing.Point(150, 204);
            this.tbFormBonStTiGr_7.MaxLength = 3;
            this.tbFormBonStTiGr_7.Name = "tbFormBonStTiGr_7";
            this.tbFormBonStTiGr_7.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_7.TabIndex = 154;
            // 
            // tbFormBonStLa_7
            // 
            this.tbFormBonStLa_7.Location = new System.Drawing.Point(200, 204);
            this.tbFormBonStLa_7.MaxLength = 3;
            this.tbFormBonStLa_7.Name = "tbFormBonStLa_7";
            this.tbFormBonStLa_7.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_7.TabIndex = 155;
            // 
            // tbFormBonStSc_7
            // 
            this.tbFormBonStSc_7.Location = new System.Drawing.Point(250, 204);
            this.tbFormBonStSc_7.MaxLength = 3;
            this.tbFormBonStSc_7.Name = "tbFormBonStSc_7";
            this.tbFormBonStSc_7.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_7.TabIndex = 156;
            // 
            // lblFormBonStNr8
            // 
            this.lblFormBonStNr8.AutoSize = true;
            this.lblFormBonStNr8.Location = new System.Drawing.Point(8, 235);
            this.lblFormBonStNr8.Name = "lblFormBonStNr8";
            this.lblFormBonStNr8.Text = "8";
            // 
            // tbFormBonSt_8
            // 
            this.tbFormBonSt_8.Location = new System.Drawing.Point(28, 232);
            this.tbFormBonSt_8.MaxLength = 20;
            this.tbFormBonSt_8.Name = "tbFormBonSt_8";
            this.tbFormBonSt_8.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_8.TabIndex = 157;
            // 
            // tbFormBonStTiGr_8
            // 
            this.tbFormBonStTiGr_8.Location = new System.Drawing.Point(150, 232);
            this.tbFormBonStTiGr_8.MaxLength = 3;
            this.tbFormBonStTiGr_8.Name = "tbFormBonStTiGr_8";
            this.tbFormBonStTiGr_8.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_8.TabIndex = 158;
            // 
            // tbFormBonStLa_8
            // 
            this.tbFormBonStLa_8.Location = new System.Drawing.Point(200, 232);
            this.tbFormBonStLa_8.MaxLength = 3;
            this.tbFormBonStLa_8.Name = "tbFormBonStLa_8";
            this.tbFormBonStLa_8.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_8.TabIndex = 159;
            // 
            // tbFormBonStSc_8
            // 
            this.tbFormBonStSc_8.Location = new System.Drawing.Point(250, 232);
            this.tbFormBonStSc_8.MaxLength = 3;
            this.tbFormBonStSc_8.Name = "tbFormBonStSc_8";
            this.tbFormBonStSc_8.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_8.TabIndex = 160;
            // 
            // lblFormBonStNr9
            // 
            this.lblFormBonStNr9.AutoSize = true;
            this.lblFormBonStNr9.Location = new System.Drawing.Point(8, 263);
            this.lblFormBonStNr9.Name = "lblFormBonStNr9";
            this.lblFormBonStNr9.Text = "9";
            // 
            // tbFormBonSt_9
            // 
            this.tbFormBonSt_9.Location = new System.Drawing.Point(28, 260);
            this.tbFormBonSt_9.MaxLength = 20;
            this.tbFormBonSt_9.Name = "tbFormBonSt_9";
            this.tbFormBonSt_9.Size = new System.Drawing.Size(115, 20);
            this.tbFormBonSt_9.TabIndex = 161;
            // 
            // tbFormBonStTiGr_9
            // 
            this.tbFormBonStTiGr_9.Location = new System.Drawing.Point(150, 260);
            this.tbFormBonStTiGr_9.MaxLength = 3;
            this.tbFormBonStTiGr_9.Name = "tbFormBonStTiGr_9";
            this.tbFormBonStTiGr_9.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStTiGr_9.TabIndex = 162;
            // 
            // tbFormBonStLa_9
            // 
            this.tbFormBonStLa_9.Location = new System.Drawing.Point(200, 260);
            this.tbFormBonStLa_9.MaxLength = 3;
            this.tbFormBonStLa_9.Name = "tbFormBonStLa_9";
            this.tbFormBonStLa_9.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStLa_9.TabIndex = 163;
            // 
            // tbFormBonStSc_9
            // 
            this.tbFormBonStSc_9.Location = new System.Drawing.Point(250, 260);
            this.tbFormBonStSc_9.MaxLength = 3;
            this.tbFormBonStSc_9.Name = "tbFormBonStSc_9";
            this.tbFormBonStSc_9.Size = new System.Drawing.Size(44, 20);
            this.tbFormBonStSc_9.TabIndex = 164;
            // 
            // uGroupBoxTransTrans
            // 
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransKein);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransWalla);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransTBTalt);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransTBT);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransDIN66019);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransE8);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransE9);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransGruber);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransNoris);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransHartek1);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransHartek2Alt);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransHartek2);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransElresta);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransNewsElectronic);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransAddimat);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransMelitta);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransDemo);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransFidelio);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransFilial);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransChipEinl);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransEKarte);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransBondruckKDisp);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransEnomatic);
            this.uGroupBoxTransTrans.Controls.Add(this.rbTransHartek3);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransCom);
            this.uGroupBoxTransTrans.Controls.Add(this.uceTransCom);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransIP);
            this.uGroupBoxTransTrans.Controls.Add(this.tbTransIP);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransIP_Timeout);
            this.uGroupBoxTransTrans.Controls.Add(this.xtbTransIP_Timeout);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransSchanktisch);
            this.uGroupBoxTransTrans.Controls.Add(this.xtbTransSchanktisch);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransPause);
            this.uGroupBoxTransTrans.Controls.Add(this.xtbTransPause);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransArtikelNrRgDruck);
            this.uGroupBoxTransTrans.Controls.Add(this.xtbTransArtikelNrRgDruck);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransZiAktual);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransTouchAktual);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransFilialTCPIP);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransSchanktischBedAdd);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransSchanktischRgDruck);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransBdAnmErl);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransBdAbmErl);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransMinimieren);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransSchankkreditUmleiten);
            this.uGroupBoxTransTrans.Controls.Add(this.lblTransSchankkreditUmleiten);
            this.uGroupBoxTransTrans.Controls.Add(this.xtbTransSchankkreditUmleiten);
            this.uGroupBoxTransTrans.Controls.Add(this.ucbTransKreditHoechsteNr);
            this.uGroupBoxTransTrans.Location = new System.Drawing.Point(10, 8);
            this.uGroupBoxTransTrans.Name = "uGroupBoxTransTrans";
            this.uGroupBoxTransTrans.Size = new System.Drawing.Size(620, 530);
            this.uGroupBoxTransTrans.TabIndex = 165;
            this.uGroupBoxTransTrans.Text = "Übertragung";
            // 
            // rbTransKein
            // 
            this.rbTransKein.Location = new System.Drawing.Point(8, 20);
            this.rbTransKein.Name = "rbTransKein";
            this.rbTransKein.Size = new System.Drawing.Size(150, 20);
            this.rbTransKein.TabIndex = 166;
            this.rbTransKein.Text = "keine";
            // 
            // rbTransWalla
            // 
            this.rbTransWalla.Location = new System.Drawing.Point(8, 44);
            this.rbTransWalla.Name = "rbTransWalla";
            this.rbTransWalla.Size = new System.Drawing.Size(150, 20);
            this.rbTransWalla.TabIndex = 167;
            this.rbTransWalla.Text = "Walla";
            // 
            // rbTransTBTalt
            // 
            this.rbTransTBTalt.Location = new System.Drawing.Point(8, 68);
            this.rbTransTBTalt.Name = "rbTransTBTalt";
            this.rbTransTBTalt.Size = new System.Drawing.Size(150, 20);
            this.rbTransTBTalt.TabIndex = 168;
            this.rbTransTBTalt.Text = "TBT alt";
            // 
            // rbTransTBT
            // 
            this.rbTransTBT.Location = new System.Drawing.Point(8, 92);
            this.rbTransTBT.Name = "rbTransTBT";
            this.rbTransTBT.Size = new System.Drawing.Size(150, 20);
            this.rbTransTBT.TabIndex = 169;
            this.rbTransTBT.Text = "TBT";
            // 
            // rbTransDIN66019
            // 
            this.rbTransDIN66019.Location = new System.Drawing.Point(8, 116);
            this.rbTransDIN66019.Name = "rbTransDIN66019";
            this.rbTransDIN66019.Size = new System.Drawing.Size(150, 20);
            this.rbTransDIN66019.TabIndex = 170;
            this.rbTransDIN66019.Text = "DIN 66019";
            // 
            // rbTransE8
            // 
            this.rbTransE8.Location = new System.Drawing.Point(8, 140);
            this.rbTransE8.Name = "rbTransE8";
            this.rbTransE8.Size = new System.Drawing.Size(150, 20);
            this.rbTransE8.TabIndex = 171;
            this.rbTransE8.Text = "E8";
            // 
            // rbTransE9
            // 
            this.rbTransE9.Location = new System.Drawing.Point(8, 164);
            this.rbTransE9.Name = "rbTransE9";
            this.rbTransE9.Size = new System.Drawing.Size(150, 20);
            this.rbTransE9.TabIndex = 172;
            this.rbTransE9.Text = "E9";
            // 
            // rbTransGruber
            // 
            this.rbTransGruber.Location = new System.Drawing.Point(8, 188);
            this.rbTransGruber.Name = "rbTransGruber";
            this.rbTransGruber.Size = new System.Drawing.Size(150, 20);
            this.rbTransGruber.TabIndex = 173;
            this.rbTransGruber.Text = "Gruber";
            // 
            // rbTransNoris
            // 
            this.rbTransNoris.Location = new System.Drawing.Point(8, 212);
            this.rbTransNoris.Name = "rbTransNoris";
            this.rbTransNoris.Size = new System.Drawing.Size(150, 20);
            this.rbTransNoris.TabIndex = 174;
            this.rbTransNoris.Text = "Noris";
            // 
            // rbTransHartek1
            // 
            this.rbTransHartek1.Location = new System.Drawing.Point(8, 236);
            this.rbTransHartek1.Name = "rbTransHartek1";
            this.rbTransHartek1.Size = new System.Drawing.Size(150, 20);
            this.rbTransHartek1.TabIndex = 175;
            this.rbTransHartek1.Text = "Hartek 1";
            // 
            // rbTransHartek2Alt
            // 
            this.rbTransHartek2Alt.Location = new System.Drawing.Point(8, 260);
            this.rbTransHartek2Alt.Name = "rbTransHartek2Alt";
            this.rbTransHartek2Alt.Size = new System.Drawing.Size(150, 20);
            this.rbTransHartek2Alt.TabIndex = 176;
            this.rbTransHartek2Alt.Text = "Hartek 2 alt";
            // 
            // rbTransHartek2
            // 
            this.rbTransHartek2.Location = new System.Drawing.Point(8, 284);
            this.rbTransHartek2.Name = "rbTransHartek2";
            this.rbTransHartek2.Size = new System.Drawing.Size(150, 20);
            this.rbTransHartek2.TabIndex = 177;
            this.rbTransHartek2.Text = "Hartek 2";
            // 
            // rbTransElresta
            // 
            this.rbTransElresta.Location = new System.Drawing.Point(168, 20);
            this.rbTransElresta.Name = "rbTransElresta";
            this.rbTransElresta.Size = new System.Drawing.Size(150, 20);
            this.rbTransElresta.TabIndex = 178;
            this.rbTransElresta.Text = "Elresta";
            // 
            // rbTransNewsElectronic
            // 
            this.rbTransNewsElectronic.Location = new System.Drawing.Point(168, 44);
            this.rbTransNewsElectronic.Name = "rbTransNewsElectronic";
            this.rbTransNewsElectronic.Size = new System.Drawing.Size(150, 20);
            this.rbTransNewsElectronic.TabIndex = 179;
            this.rbTransNewsElectronic.Text = "News Electronic";
            // 
            // rbTransAddimat
            // 
            this.rbTransAddimat.Location = new System.Drawing.Point(168, 68);
            this.rbTransAddimat.Name = "rbTransAddimat";
            this.rbTransAddimat.Size = new System.Drawing.Size(150, 20);
            this.rbTransAddimat.TabIndex = 180;
            this.rbTransAddimat.Text = "Addimat";
            // 
            // rbTransMelitta
            // 
            this.rbTransMelitta.Location = new System.Drawing.Point(168, 92);
            this.rbTransMelitta.Name = "rbTransMelitta";
            this.rbTransMelitta.Size = new System.Drawing.Size(150, 20);
            this.rbTransMelitta.TabIndex = 181;
            this.rbTransMelitta.Text = "Melitta";
            // 
            // rbTransDemo
            // 
            this.rbTransDemo.Location = new System.Drawing.Point(168, 116);
            this.rbTransDemo.Name = "rbTransDemo";
            this.rbTransDemo.Size = new System.Drawing.Size(150, 20);
            this.rbTransDemo.TabIndex = 182;
            this.rbTransDemo.Text = "Demo";
            // 
            // rbTransFidelio
            // 
            this.rbTransFidelio.Location = new System.Drawing.Point(168, 140);
            this.rbTransFidelio.Name = "rbTransFidelio";
            this.rbTransFidelio.Size = new System.Drawing.Size(150, 20);
            this.rbTransFidelio.TabIndex = 183;
            this.rbTransFidelio.Text = "Fidelio";
            // 
            // rbTransFilial
            // 
            this.rbTransFilial.Location = new System.Drawing.Point(168, 164);
            this.rbTransFilial.Name = "rbTransFilial";
            this.rbTransFilial.Size = new System.Drawing.Size(150, 20);
            this.rbTransFilial.TabIndex = 184;
            this.rbTransFilial.Text = "Filialverwaltung";
            // 
            // rbTransChipEinl
            // 
            this.rbTransChipEinl.Location = new System.Drawing.Point(168, 188);
            this.rbTransChipEinl.Name = "rbTransChipEinl";
            this.rbTransChipEinl.Size = new System.Drawing.Size(150, 20);
            this.rbTransChipEinl.TabIndex = 185;
            this.rbTransChipEinl.Text = "Chip einlesen";
            // 
            // rbTransEKarte
            // 
            this.rbTransEKarte.Location = new System.Drawing.Point(168, 212);
            this.rbTransEKarte.Name = "rbTransEKarte";
            this.rbTransEKarte.Size = new System.Drawing.Size(150, 20);
            this.rbTransEKarte.TabIndex = 186;
            this.rbTransEKarte.Text = "E-Karte";
            // 
            // rbTransBondruckKDisp
            // 
            this.rbTransBondruckKDisp.Location = new System.Drawing.Point(168, 236);
            this.rbTransBondruckKDisp.Name = "rbTransBondruckKDisp";
            this.rbTransBondruckKDisp.Size = new System.Drawing.Size(150, 20);
            this.rbTransBondruckKDisp.TabIndex = 187;
            this.rbTransBondruckKDisp.Text = "Bondruck Küchendisplay";
            // 
            // rbTransEnomatic
            // 
            this.rbTransEnomatic.Location = new System.Drawing.Point(168, 260);
            this.rbTransEnomatic.Name = "rbTransEnomatic";
            this.rbTransEnomatic.Size = new System.Drawing.Size(150, 20);
            this.rbTransEnomatic.TabIndex = 188;
            this.rbTransEnomatic.Text = "Enomatic";
            // 
            // rbTransHartek3
            // 
            this.rbTransHartek3.Location = new System.Drawing.Point(168, 284);
            this.rbTransHartek3.Name = "rbTransHartek3";
            this.rbTransHartek3.Size = new System.Drawing.Size(150, 20);
            this.rbTransHartek3.TabIndex = 189;
            this.rbTransHartek3.Text = "Hartek 3";
            // 
            // lblTransCom
            // 
            this.lblTransCom.AutoSize = true;
            this.lblTransCom.Location = new System.Drawing.Point(340, 23);
            this.lblTransCom.Name = "lblTransCom";
            this.lblTransCom.Text = "Schnittstelle";
            // 
            // uceTransCom
            // 
            this.uceTransCom.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceTransCom.Location = new System.Drawing.Point(460, 20);
            this.uceTransCom.Name = "uceTransCom";
            this.uceTransCom.Size = new System.Drawing.Size(100, 21);
            this.uceTransCom.TabIndex = 190;
            // 
            // lblTransIP
            // 
            this.lblTransIP.AutoSize = true;
            this.lblTransIP.Location = new System.Drawing.Point(340, 49);
            this.lblTransIP.Name = "lblTransIP";
            this.lblTransIP.Text = "IP-Adresse";
            // 
            // tbTransIP
            // 
            this.tbTransIP.Location = new System.Drawing.Point(460, 46);
            this.tbTransIP.Name = "tbTransIP";
            this.tbTransIP.Size = new System.Drawing.Size(120, 20);
            this.tbTransIP.TabIndex = 191;
            // 
            // lblTransIP_Timeout
            // 
            this.lblTransIP_Timeout.AutoSize = true;
            this.lblTransIP_Timeout.Location = new System.Drawing.Point(340, 75);
            this.lblTransIP_Timeout.Name = "lblTransIP_Timeout";
            this.lblTransIP_Timeout.Text = "Timeout";
            // 
            // xtbTransIP_Timeout
            // 
            this.xtbTransIP_Timeout.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTransIP_Timeout.Location = new System.Drawing.Point(460, 72);
            this.xtbTransIP_Timeout.MaxLength = 5;
            this.xtbTransIP_Timeout.Name = "xtbTransIP_Timeout";
            this.xtbTransIP_Timeout.Size = new System.Drawing.Size(60, 20);
            this.xtbTransIP_Timeout.TabIndex = 192;
            // 
            // lblTransSchanktisch
            // 
            this.lblTransSchanktisch.AutoSize = true;
            this.lblTransSchanktisch.Location = new System.Drawing.Point(340, 101);
            this.lblTransSchanktisch.Name = "lblTransSchanktisch";
            this.lblTransSchanktisch.Text = "Schanktisch";
            // 
            // xtbTransSchanktisch
            // 
            this.xtbTransSchanktisch.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTransSchanktisch.Location = new System.Drawing.Point(460, 98);
            this.xtbTransSchanktisch.MaxLength = 5;
            this.xtbTransSchanktisch.Name = "xtbTransSchanktisch";
            this.xtbTransSchanktisch.Size = new System.Drawing.Size(60, 20);
            this.xtbTransSchanktisch.TabIndex = 193;
            // 
            // lblTransPause
            // 
            this.lblTransPause.AutoSize = true;
            this.lblTransPause.Location = new System.Drawing.Point(340, 127);
            this.lblTransPause.Name = "lblTransPause";
            this.lblTransPause.Text = "Pause";
            // 
            // xtbTransPause
            // 
            this.xtbTransPause.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTransPause.Location = new System.Drawing.Point(460, 124);
            this.xtbTransPause.MaxLength = 5;
            this.xtbTransPause.Name = "xtbTransPause";
            this.xtbTransPause.Size = new System.Drawing.Size(60, 20);
            this.xtbTransPause.TabIndex = 194;
            // 
            // lblTransArtikelNrRgDruck
            // 
            this.lblTransArtikelNrRgDruck.AutoSize = true;
            this.lblTransArtikelNrRgDruck.Location = new System.Drawing.Point(340, 153);
            this.lblTransArtikelNrRgDruck.Name = "lblTransArtikelNrRgDruck";
            this.lblTransArtikelNrRgDruck.Text = "Artikel Rg.-Druck";
            // 
            // xtbTransArtikelNrRgDruck
            // 
            this.xtbTransArtikelNrRgDruck.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
            this.xtbTransArtikelNrRgDruck.Location = new System.Drawing.Point(460, 150);
            this.xtbTransArtikelNrRgDruck.MaxLength = 5;
            this.xtbTransArtikelNrRgDruck.Name = "xtbTransArtikelNrRgDruck";
            this.xtbTransArtikelNrRgDruck.Size = new System.Drawing.Size(60, 20);
            this.xtbTransArtikelNrRgDruck.TabIndex = 195;
            // 
            // ucbTransZiAktual
            // 
            this.ucbTransZiAktual.Location = new System.Drawing.Point(340, 176);
            this.ucbTransZiAktual.Name = "ucbTransZiAktual";
            this.ucbTransZiAktual.Size = new System.Drawing.Size(270, 20);
            this.ucbTransZiAktual.TabIndex = 196;
            this.ucbTransZiAktual.Text = "Zimmer aktualisieren";
            // 
            // ucbTransTouchAktual
            // 
            this.ucbTransTouchAktual.Location = new System.Drawing.Point(340, 200);
            this.ucbTransTouchAktual.Name = "ucbTransTouchAktual";
            this.ucbTransTouchAktual.Size = new System.Drawing.Size(270, 20);
            this.ucbTransTouchAktual.TabIndex = 197;
            this.ucbTransTouchAktual.Text = "Touchbelegung aktualisieren";
            // 
            // ucbTransFilialTCPIP
            // 
            this.ucbTransFilialTCPIP.Location = new System.Drawing.Point(340, 224);
            this.ucbTransFilialTCPIP.Name = "ucbTransFilialTCPIP";
            this.ucbTransFilialTCPIP.Size = new System.Drawing.Size(270, 20);
            this.ucbTransFilialTCPIP.TabIndex = 198;
            this.ucbTransFilialTCPIP.Text = "Filialverwaltung TCP/IP";
            // 
            // ucbTransSchanktischBedAdd
            // 
            this.ucbTransSchanktischBedAdd.Location = new System.Drawing.Point(340, 248);
            this.ucbTransSchanktischBedAdd.Name = "ucbTransSchanktischBedAdd";
            this.ucbTransSchanktischBedAdd.Size = new System.Drawing.Size(270, 20);
            this.ucbTransSchanktischBedAdd.TabIndex = 199;
            this.ucbTransSchanktischBedAdd.Text = "Schanktisch + Bediener";
            // 
            // ucbTransSchanktischRgDruck
            // 
            this.ucbTransSchanktischRgDruck.Location = new System.Drawing.Point(340, 272);
            this.ucbTransSchanktischRgDruck.Name = "ucbTransSchanktischRgDruck";
            this.ucbTransSchanktischRgDruck.Size = new System.Drawing.Size(270, 20);
            this.ucbTransSchanktischRgDruck.TabIndex = 200;
            this.ucbTransSchanktischRgDruck.Text = "Schanktisch Rechnungsdruck";
            // 
            // ucbTransBdAnmErl
            // 
            this.ucbTransBdAnmErl.Location = new System.Drawing.Point(340, 296);
            this.ucbTransBdAnmErl.Name = "ucbTransBdAnmErl";
            this.ucbTransBdAnmErl.Size = new System.Drawing.Size(270, 20);
            this.ucbTransBdAnmErl.TabIndex = 201;
            this.ucbTransBdAnmErl.Text = "Bediener anmelden erlaubt";
            // 
            // ucbTransBdAbmErl
            // 
            this.ucbTransBdAbmErl.Location = new System.Drawing.Point(340, 320);
            this.ucbTransBdAbmErl.Name = "ucbTransBdAbmErl";
            this.ucbTransBdAbmErl.Size = new System.Drawing.Size(270, 20);
            this.ucbTransBdAbmErl.TabIndex = 202;
            this.ucbTransBdAbmErl.Text = "Bediener abmelden erlaubt";
            // 
            // ucbTransMinimieren
            // 
            this.ucbTransMinimieren.Location = new System.Drawing.Point(340, 344);
            this.ucbTransMinimieren.Name = "ucbTransMinimieren";
            this.ucbTransMinimieren.Size = new System.Drawing.Size(270, 20);
            this.ucbTransMinimieren.TabIndex = 203;
            this.ucbTransMinimieren.Text = "Minimieren";
            // 
            // ucbTransSchankkreditUmleiten
            // 
            this.ucbTransSchankkreditUmleiten.Location = new System.Drawing.Point(340, 368);
            this.ucbTransSchankkreditUmleiten.Name = "ucbTransSchankkreditUmleiten";
            this.ucbTransSchankkreditUmleiten.Size = new System.Drawing.Size(270, 20);
            this.ucbTransSchankkreditUmleiten.TabIndex = 204;
            this.ucbTransSchankkreditUmleiten.Text = "Schankkredit umleiten";
            // 
            // lblTransSchankkreditUmleiten
            // 
            this.lblTransSchankkreditUmleiten.AutoSize = true;
            this.lblTransSchankkreditUmleiten.Location = new System.Drawing.Point(340, 395);
            this.lblTransSchankkreditUmleiten.Name = "lblTransSchankkreditUmleiten";
            this.lblTransSchankkreditUmleiten.Text = "auf Bediener";
            // 
            // xtbTransSchankkreditUmleiten
            // 
            this.xtbTransSchankkreditUmleiten.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransSchankkreditUmleiten.Location = new System.Drawing.Point(460, 392);
            this.xtbTransSchankkreditUmleiten.MaxLength = 4;
            this.xtbTransSchankkreditUmleiten.Name = "xtbTransSchankkreditUmleiten";
            this.xtbTransSchankkreditUmleiten.Size = new System.Drawing.Size(60, 20);
            this.xtbTransSchankkreditUmleiten.TabIndex = 205;
            // 
            // ucbTransKreditHoechsteNr
            // 
            this.ucbTransKreditHoechsteNr.Location = new System.Drawing.Point(340, 418);
            this.ucbTransKreditHoechsteNr.Name = "ucbTransKreditHoechsteNr";
            this.ucbTransKreditHoechsteNr.Size = new System.Drawing.Size(270, 20);
            this.ucbTransKreditHoechsteNr.TabIndex = 206;
            this.ucbTransKreditHoechsteNr.Text = "Kredit höchste Nummer";
            // 
            // uGroupBoxTransKasse
            // 
            this.uGroupBoxTransKasse.Controls.Add(this.ucbTransKredit);
            this.uGroupBoxTransKasse.Controls.Add(this.ucbTransStarten);
            this.uGroupBoxTransKasse.Controls.Add(this.lblTransStarten);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransStarten);
            this.uGroupBoxTransKasse.Controls.Add(this.ucbTransPruefen);
            this.uGroupBoxTransKasse.Controls.Add(this.lblTransPruefen);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransPruefen_1);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransPruefen_2);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransPruefen_3);
            this.uGroupBoxTransKasse.Controls.Add(this.lblTransKredit);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit_1);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit2_1);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit_2);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit2_2);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit_3);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit2_3);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit_4);
            this.uGroupBoxTransKasse.Controls.Add(this.xtbTransKredit2_4);
            this.uGroupBoxTransKasse.Location = new System.Drawing.Point(640, 8);
            this.uGroupBoxTransKasse.Name = "uGroupBoxTransKasse";
            this.uGroupBoxTransKasse.Size = new System.Drawing.Size(310, 300);
            this.uGroupBoxTransKasse.TabIndex = 207;
            this.uGroupBoxTransKasse.Text = "Kasse";
            // 
            // ucbTransKredit
            // 
            this.ucbTransKredit.Location = new System.Drawing.Point(8, 20);
            this.ucbTransKredit.Name = "ucbTransKredit";
            this.ucbTransKredit.Size = new System.Drawing.Size(290, 20);
            this.ucbTransKredit.TabIndex = 208;
            this.ucbTransKredit.Text = "Kredit";
            // 
            // ucbTransStarten
            // 
            this.ucbTransStarten.Location = new System.Drawing.Point(8, 44);
            this.ucbTransStarten.Name = "ucbTransStarten";
            this.ucbTransStarten.Size = new System.Drawing.Size(290, 20);
            this.ucbTransStarten.TabIndex = 209;
            this.ucbTransStarten.Text = "Übertragung starten";
            // 
            // lblTransStarten
            // 
            this.lblTransStarten.AutoSize = true;
            this.lblTransStarten.Location = new System.Drawing.Point(8, 71);
            this.lblTransStarten.Name = "lblTransStarten";
            this.lblTransStarten.Text = "Starten von";
            // 
            // xtbTransStarten
            // 
            this.xtbTransStarten.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransStarten.Location = new System.Drawing.Point(128, 68);
            this.xtbTransStarten.MaxLength = 3;
            this.xtbTransStarten.Name = "xtbTransStarten";
            this.xtbTransStarten.Size = new System.Drawing.Size(50, 20);
            this.xtbTransStarten.TabIndex = 210;
            // 
            // ucbTransPruefen
            // 
            this.ucbTransPruefen.Location = new System.Drawing.Point(8, 94);
            this.ucbTransPruefen.Name = "ucbTransPruefen";
            this.ucbTransPruefen.Size = new System.Drawing.Size(290, 20);
            this.ucbTransPruefen.TabIndex = 211;
            this.ucbTransPruefen.Text = "Übertragung prüfen";
            // 
            // lblTransPruefen
            // 
            this.lblTransPruefen.AutoSize = true;
            this.lblTransPruefen.Location = new System.Drawing.Point(8, 121);
            this.lblTransPruefen.Name = "lblTransPruefen";
            this.lblTransPruefen.Text = "Prüfen von";
            // 
            // xtbTransPruefen_1
            // 
            this.xtbTransPruefen_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransPruefen_1.Location = new System.Drawing.Point(128, 118);
            this.xtbTransPruefen_1.MaxLength = 3;
            this.xtbTransPruefen_1.Name = "xtbTransPruefen_1";
            this.xtbTransPruefen_1.Size = new System.Drawing.Size(50, 20);
            this.xtbTransPruefen_1.TabIndex = 212;
            // 
            // xtbTransPruefen_2
            // 
            this.xtbTransPruefen_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransPruefen_2.Location = new System.Drawing.Point(183, 118);
            this.xtbTransPruefen_2.MaxLength = 3;
            this.xtbTransPruefen_2.Name = "xtbTransPruefen_2";
            this.xtbTransPruefen_2.Size = new System.Drawing.Size(50, 20);
            this.xtbTransPruefen_2.TabIndex = 213;
            // 
            // xtbTransPruefen_3
            // 
            this.xtbTransPruefen_3.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransPruefen_3.Location = new System.Drawing.Point(238, 118);
            this.xtbTransPruefen_3.MaxLength = 3;
            this.xtbTransPruefen_3.Name = "xtbTransPruefen_3";
            this.xtbTransPruefen_3.Size = new System.Drawing.Size(50, 20);
            this.xtbTransPruefen_3.TabIndex = 214;
            // 
            // lblTransKredit
            // 
            this.lblTransKredit.AutoSize = true;
            this.lblTransKredit.Location = new System.Drawing.Point(8, 147);
            this.lblTransKredit.Name = "lblTransKredit";
            this.lblTransKredit.Text = "Kredit von";
            // 
            // xtbTransKredit_1
            // 
            this.xtbTransKredit_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit_1.Location = new System.Drawing.Point(128, 144);
            this.xtbTransKredit_1.MaxLength = 3;
            this.xtbTransKredit_1.Name = "xtbTransKredit_1";
            this.xtbTransKredit_1.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit_1.TabIndex = 215;
            // 
            // xtbTransKredit2_1
            // 
            this.xtbTransKredit2_1.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit2_1.Location = new System.Drawing.Point(183, 144);
            this.xtbTransKredit2_1.MaxLength = 3;
            this.xtbTransKredit2_1.Name = "xtbTransKredit2_1";
            this.xtbTransKredit2_1.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit2_1.TabIndex = 216;
            // 
            // xtbTransKredit_2
            // 
            this.xtbTransKredit_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit_2.Location = new System.Drawing.Point(128, 170);
            this.xtbTransKredit_2.MaxLength = 3;
            this.xtbTransKredit_2.Name = "xtbTransKredit_2";
            this.xtbTransKredit_2.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit_2.TabIndex = 217;
            // 
            // xtbTransKredit2_2
            // 
            this.xtbTransKredit2_2.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit2_2.Location = new System.Drawing.Point(183, 170);
            this.xtbTransKredit2_2.MaxLength = 3;
            this.xtbTransKredit2_2.Name = "xtbTransKredit2_2";
            this.xtbTransKredit2_2.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit2_2.TabIndex = 218;
            // 
            // xtbTransKredit_3
            // 
            this.xtbTransKredit_3.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit_3.Location = new System.Drawing.Point(128, 196);
            this.xtbTransKredit_3.MaxLength = 3;
            this.xtbTransKredit_3.Name = "xtbTransKredit_3";
            this.xtbTransKredit_3.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit_3.TabIndex = 219;
            // 
            // xtbTransKredit2_3
            // 
            this.xtbTransKredit2_3.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit2_3.Location = new System.Drawing.Point(183, 196);
            this.xtbTransKredit2_3.MaxLength = 3;
            this.xtbTransKredit2_3.Name = "xtbTransKredit2_3";
            this.xtbTransKredit2_3.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit2_3.TabIndex = 220;
            // 
            // xtbTransKredit_4
            // 
            this.xtbTransKredit_4.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit_4.Location = new System.Drawing.Point(128, 222);
            this.xtbTransKredit_4.MaxLength = 3;
            this.xtbTransKredit_4.Name = "xtbTransKredit_4";
            this.xtbTransKredit_4.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit_4.TabIndex = 221;
            // 
            // xtbTransKredit2_4
            // 
            this.xtbTransKredit2_4.InsertMode = XTextBox.XTextBox.enumInsertMode.Alphanumeric;
            this.xtbTransKredit2_4.Location = new System.Drawing.Point(183, 222);
            this.xtbTransKredit2_4.MaxLength = 3;
            this.xtbTransKredit2_4.Name = "xtbTransKredit2_4";
            this.xtbTransKredit2_4.Size = new System.Drawing.Size(50, 20);
            this.xtbTransKredit2_4.TabIndex = 222;
            // 
            // uBtnSpeichern
            // 
            this.uBtnSpeichern.Appearance = appearance1;
            this.uBtnSpeichern.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSpeichern.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSpeichern.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSpeichern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.uBtnSpeichern.Location = new System.Drawing.Point(690, 592);
            this.uBtnSpeichern.Name = "uBtnSpeichern";
            this.uBtnSpeichern.Size = new System.Drawing.Size(146, 53);
            this.uBtnSpeichern.TabIndex = 223;
            this.uBtnSpeichern.Text = "Speichern";
            this.uBtnSpeichern.Click += new System.EventHandler(this.uBtnSpeichern_Click);
            // 
            // uBtnSchliessen
            // 
            this.uBtnSchliessen.Appearance = appearance1;
            this.uBtnSchliessen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
            this.uBtnSchliessen.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uBtnSchliessen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uBtnSchliessen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.uBtnSchliessen.Location = new System.Drawing.Point(842, 592);
            this.uBtnSchliessen.Name = "uBtnSchliessen";
            this.uBtnSchliessen.Size = new System.Drawing.Size(146, 53);
            this.uBtnSchliessen.TabIndex = 224;
            this.uBtnSchliessen.Text = "Schließen";
            this.uBtnSchliessen.Click += new System.EventHandler(this.uBtnSchliessen_Click);
            // 
            // formKAFAEAPSQL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(231)))), ((int)(((byte)(235)))), ((int)(((byte)(239)))));
            this.ClientSize = new System.Drawing.Size(1000, 657);
            this.Controls.Add(this.ultraTabControl1);
            this.Controls.Add(this.uBtnSpeichern);
            this.Controls.Add(this.uBtnSchliessen);
            this.Name = "formKAFAEAPSQL";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Einstellungen Arbeitsplatz";
            this.Load += new System.EventHandler(this.formKAFAEAPSQL_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).EndInit();
            this.uGroupBoxTransKasse.ResumeLayout(false);
            this.uGroupBoxTransKasse.PerformLayout();
            this.uGroupBoxTransTrans.ResumeLayout(false);
            this.uGroupBoxTransTrans.PerformLayout();
            this.uGroupBoxBonSt.ResumeLayout(false);
            this.uGroupBoxBonSt.PerformLayout();
            this.groupBoxTischAnsicht.ResumeLayout(false);
            this.groupBoxTischAnsicht.PerformLayout();
            this.groupBoxDivRgSort.ResumeLayout(false);
            this.groupBoxDivRgSort.PerformLayout();
            this.groupBoxDivBonSort.ResumeLayout(false);
            this.groupBoxDivBonSort.PerformLayout();
            this.groupBoxDivNachBon.ResumeLayout(false);
            this.groupBoxDivNachBon.PerformLayout();
            this.groupBoxDivLager.ResumeLayout(false);
            this.groupBoxDivLager.PerformLayout();
            this.groupBoxDivOM.ResumeLayout(false);
            this.groupBoxDivOM.PerformLayout();
            this.groupBoxDivArt.ResumeLayout(false);
            this.groupBoxDivArt.PerformLayout();
            this.ultraTabPageControlTransfer.ResumeLayout(false);
            this.ultraTabPageControlTransfer.PerformLayout();
            this.ultraTabPageControlForm.ResumeLayout(false);
            this.ultraTabPageControlForm.PerformLayout();
            this.ultraTabPageControlTisch.ResumeLayout(false);
            this.ultraTabPageControlTisch.PerformLayout();
            this.ultraTabPageControlBon.ResumeLayout(false);
            this.ultraTabPageControlBon.PerformLayout();
            this.ultraTabPageControlDiv.ResumeLayout(false);
            this.ultraTabPageControlDiv.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.UltraWinTabControl.UltraTabControl ultraTabControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControlDiv;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControlBon;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControlTisch;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControlForm;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControlTransfer;
        private System.Windows.Forms.Label lblWSNR;
        private XTextBox.XTextBox xtbWSNR;
        private System.Windows.Forms.Label lblWS_Name;
        private System.Windows.Forms.TextBox tbWS_Name;
        private System.Windows.Forms.GroupBox groupBoxDivArt;
        private System.Windows.Forms.RadioButton rbDivBueroplatz;
        private System.Windows.Forms.RadioButton rbDivKassenplatz;
        private System.Windows.Forms.RadioButton rbDivOM;
        private System.Windows.Forms.RadioButton rbDivPocketPC;
        private System.Windows.Forms.RadioButton rbDivLiveMonitor;
        private System.Windows.Forms.RadioButton rbDivSPh;
        private System.Windows.Forms.Label lblDivBetriebe;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivBetriebe;
        private System.Windows.Forms.Label lblDivBed;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivBed;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivVollbild;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivPwVorg;
        private System.Windows.Forms.Label lblDivPwVorg;
        private XTextBox.XTextBox xtbDivPwVorg;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivAltTab;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivHauptmaske;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivProgstartBonier;
        private System.Windows.Forms.GroupBox groupBoxDivOM;
        private System.Windows.Forms.RadioButton rbDivOM_DonMax;
        private System.Windows.Forms.RadioButton rbDivOM_Sol;
        private System.Windows.Forms.Label lblDivOM_COM;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ucbDivOM_COM;
        private System.Windows.Forms.Label lblDivOM_IniNr;
        private XTextBox.XTextBox xtbDivOM_IniNr;
        private System.Windows.Forms.Label lblDivOM_Code;
        private XTextBox.XTextBox xtbDivOM_Code;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivOM_RgAnzVor;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivOM_RgAnzNach;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivOM_RgFormMerken;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivOM_RgAnzeigen;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivOM_ZI_SortZI;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivOM_ZI_SortName;
        private System.Windows.Forms.GroupBox groupBoxDivLager;
        private System.Windows.Forms.RadioButton rbDivLagerBed;
        private System.Windows.Forms.RadioButton rbDivLagerNr;
        private System.Windows.Forms.Label lblDivLager;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivLager;
        private System.Windows.Forms.Label lblDivLagerRezeptur;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivLagerRezeptur;
        private System.Windows.Forms.Label lblDivKarte;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivKarte;
        private System.Windows.Forms.Label lblDivKarteMenu;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivKarteMenu;
        private System.Windows.Forms.Label lblDivKarteLager;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDivKarteLager;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivGrafikKraeftigeFarben;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivGrafikButtonsOhneFarbverlauf;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivSB_Loesung;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbShutdown;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbShutdownRestart;
        private System.Windows.Forms.GroupBox groupBoxDivNachBon;
        private System.Windows.Forms.RadioButton rbDivNachBonBedEing;
        private System.Windows.Forms.RadioButton rbDivNachBonTischEing;
        private System.Windows.Forms.GroupBox groupBoxDivBonSort;
        private System.Windows.Forms.RadioButton rbDivBonSortEingabe;
        private System.Windows.Forms.RadioButton rbDivBonSortKZ;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivBonSortButtonGang;
        private System.Windows.Forms.GroupBox groupBoxDivRgSort;
        private System.Windows.Forms.RadioButton rbDivRgSortEingabe;
        private System.Windows.Forms.RadioButton rbDivRgSortKZ;
        private System.Windows.Forms.RadioButton rbDivRgSortWG;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivBonSofortVerb;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRetrUeberspr;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDiv_Bonierzeilen;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDiv_SammelnArtikelPreis0loeschen;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDiv_SammelnBeilPreis0loeschen;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDiv_KarteMerken;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDiv_Lock;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivBonZeilenGross;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRabatt;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRgDruckVerpfl;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRgDruckKein;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRgDruckFrage;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRgDruckFrageDuplikat;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRgReKorrStornoRg;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivRgProArtikel;
        private System.Windows.Forms.Label lblBedButtons;
        private XTextBox.XTextBox xtbBedButtons;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbBedButtonsAbmelden;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivTiGrStatistik;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbPLZ;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivLogBonier;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDivBedAbrPW2;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbMixAndMatch;
        private System.Windows.Forms.Label lblMixAndMatchVariante;
        private XTextBox.XTextBox xtbMixAndMatchVariante;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbZimmerbuchen;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbAltersabfrage;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbQuickScan;
        private System.Windows.Forms.GroupBox groupBoxTischAnsicht;
        private System.Windows.Forms.RadioButton rbTischUebersicht;
        private System.Windows.Forms.RadioButton rbTischPlan;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischZiPlan;
        private System.Windows.Forms.Label lblTischVorgabe;
        private XTextBox.XTextBox xtbTischVorgabe;
        private System.Windows.Forms.Label lblTischRaeume;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorTischRaeume;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischEingUeberspr;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischGleichZimmer;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischZuordnTiZi;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischZuordnZiTi;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischGleichZimmerTischeingabe;
        private System.Windows.Forms.Label lblTischFarbAend;
        private XTextBox.XTextBox xtbTischFarbAend;
        private System.Windows.Forms.Label lblTischVerlassenMin;
        private XTextBox.XTextBox xtbTischVerlassenMin;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTischAutomLoeschen;
        private System.Windows.Forms.Label lblTischBedAbmeldenMin;
        private XTextBox.XTextBox xtbTischBedAbmeldenMin;
        private System.Windows.Forms.Label lblTischAusnahmen;
        private XTextBox.XTextBox xtbTischAusnahmeVon1;
        private XTextBox.XTextBox xtbTischAusnahmeBis1;
        private XTextBox.XTextBox xtbTischAusnahmeVon2;
        private XTextBox.XTextBox xtbTischAusnahmeBis2;
        private XTextBox.XTextBox xtbTischAusnahmeVon3;
        private XTextBox.XTextBox xtbTischAusnahmeBis3;
        private XTextBox.XTextBox xtbTischAusnahmeVon4;
        private XTextBox.XTextBox xtbTischAusnahmeBis4;
        private System.Windows.Forms.Label lblTischErlaubteRaeume;
        private Infragistics.Win.UltraWinListView.UltraListView ulvTischRaeume;
        private System.Windows.Forms.Label lblTischErlaubteTiGruppen;
        private Infragistics.Win.UltraWinListView.UltraListView ulvTischTiGruppen;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormZwRgMgKZ;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormKommAufBon;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormBonStErl;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormBonStErlNurChef;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormKDispNurGang1sofort;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormTgBez;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbFormA4;
        private System.Windows.Forms.Label lblFormLetzteOfflKop;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtFormLetzteOfflKop;
        private System.Windows.Forms.Label lblFormPfadCrw;
        private System.Windows.Forms.TextBox tbFormPfadCrw;
        private System.Windows.Forms.Label lblFormBonsParken1;
        private System.Windows.Forms.TextBox tbFormBonsParken1;
        private System.Windows.Forms.Label lblFormBonsParkenBez1;
        private System.Windows.Forms.TextBox tbFormBonsParkenBez1;
        private System.Windows.Forms.Label lblFormBonsParken2;
        private System.Windows.Forms.TextBox tbFormBonsParken2;
        private System.Windows.Forms.Label lblFormBonsParkenBez2;
        private System.Windows.Forms.TextBox tbFormBonsParkenBez2;
        private System.Windows.Forms.Label lblBonierLimitKZ;
        private XTextBox.XTextBox xtbBonierLimitKZ;
        private System.Windows.Forms.Label lblBonierLimitMenge;
        private XTextBox.XTextBox xtbBonierLimitMenge;
        private System.Windows.Forms.Label lblBonierLimitTischVon;
        private XTextBox.XTextBox xtbBonierLimitTischVon;
        private System.Windows.Forms.Label lblBonierLimitTischBis;
        private XTextBox.XTextBox xtbBonierLimitTischBis;
        private System.Windows.Forms.Button btnFormDruckerSeiteneinzug;
        private System.Windows.Forms.Button btnFormDruckerAlias;
        private System.Windows.Forms.Button btnFormDruckerErsatz;
        private System.Windows.Forms.Button btnFormDruckerIP;
        private System.Windows.Forms.Label lblFormBonStKop;
        private XTextBox.XTextBox xtbFormBonStKop;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxBonSt;
        private System.Windows.Forms.Label lblFormBonSt;
        private System.Windows.Forms.Label lblFormBonStTiGr;
        private System.Windows.Forms.Label lblFormBonStLa;
        private System.Windows.Forms.Label lblFormBonStSc;
        private System.Windows.Forms.Label lblFormBonStNr1;
        private System.Windows.Forms.TextBox tbFormBonSt_1;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_1;
        private System.Windows.Forms.TextBox tbFormBonStLa_1;
        private System.Windows.Forms.TextBox tbFormBonStSc_1;
        private System.Windows.Forms.Label lblFormBonStNr2;
        private System.Windows.Forms.TextBox tbFormBonSt_2;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_2;
        private System.Windows.Forms.TextBox tbFormBonStLa_2;
        private System.Windows.Forms.TextBox tbFormBonStSc_2;
        private System.Windows.Forms.Label lblFormBonStNr3;
        private System.Windows.Forms.TextBox tbFormBonSt_3;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_3;
        private System.Windows.Forms.TextBox tbFormBonStLa_3;
        private System.Windows.Forms.TextBox tbFormBonStSc_3;
        private System.Windows.Forms.Label lblFormBonStNr4;
        private System.Windows.Forms.TextBox tbFormBonSt_4;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_4;
        private System.Windows.Forms.TextBox tbFormBonStLa_4;
        private System.Windows.Forms.TextBox tbFormBonStSc_4;
        private System.Windows.Forms.Label lblFormBonStNr5;
        private System.Windows.Forms.TextBox tbFormBonSt_5;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_5;
        private System.Windows.Forms.TextBox tbFormBonStLa_5;
        private System.Windows.Forms.TextBox tbFormBonStSc_5;
        private System.Windows.Forms.Label lblFormBonStNr6;
        private System.Windows.Forms.TextBox tbFormBonSt_6;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_6;
        private System.Windows.Forms.TextBox tbFormBonStLa_6;
        private System.Windows.Forms.TextBox tbFormBonStSc_6;
        private System.Windows.Forms.Label lblFormBonStNr7;
        private System.Windows.Forms.TextBox tbFormBonSt_7;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_7;
        private System.Windows.Forms.TextBox tbFormBonStLa_7;
        private System.Windows.Forms.TextBox tbFormBonStSc_7;
        private System.Windows.Forms.Label lblFormBonStNr8;
        private System.Windows.Forms.TextBox tbFormBonSt_8;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_8;
        private System.Windows.Forms.TextBox tbFormBonStLa_8;
        private System.Windows.Forms.TextBox tbFormBonStSc_8;
        private System.Windows.Forms.Label lblFormBonStNr9;
        private System.Windows.Forms.TextBox tbFormBonSt_9;
        private System.Windows.Forms.TextBox tbFormBonStTiGr_9;
        private System.Windows.Forms.TextBox tbFormBonStLa_9;
        private System.Windows.Forms.TextBox tbFormBonStSc_9;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxTransTrans;
        private System.Windows.Forms.RadioButton rbTransKein;
        private System.Windows.Forms.RadioButton rbTransWalla;
        private System.Windows.Forms.RadioButton rbTransTBTalt;
        private System.Windows.Forms.RadioButton rbTransTBT;
        private System.Windows.Forms.RadioButton rbTransDIN66019;
        private System.Windows.Forms.RadioButton rbTransE8;
        private System.Windows.Forms.RadioButton rbTransE9;
        private System.Windows.Forms.RadioButton rbTransGruber;
        private System.Windows.Forms.RadioButton rbTransNoris;
        private System.Windows.Forms.RadioButton rbTransHartek1;
        private System.Windows.Forms.RadioButton rbTransHartek2Alt;
        private System.Windows.Forms.RadioButton rbTransHartek2;
        private System.Windows.Forms.RadioButton rbTransElresta;
        private System.Windows.Forms.RadioButton rbTransNewsElectronic;
        private System.Windows.Forms.RadioButton rbTransAddimat;
        private System.Windows.Forms.RadioButton rbTransMelitta;
        private System.Windows.Forms.RadioButton rbTransDemo;
        private System.Windows.Forms.RadioButton rbTransFidelio;
        private System.Windows.Forms.RadioButton rbTransFilial;
        private System.Windows.Forms.RadioButton rbTransChipEinl;
        private System.Windows.Forms.RadioButton rbTransEKarte;
        private System.Windows.Forms.RadioButton rbTransBondruckKDisp;
        private System.Windows.Forms.RadioButton rbTransEnomatic;
        private System.Windows.Forms.RadioButton rbTransHartek3;
        private System.Windows.Forms.Label lblTransCom;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceTransCom;
        private System.Windows.Forms.Label lblTransIP;
        private System.Windows.Forms.TextBox tbTransIP;
        private System.Windows.Forms.Label lblTransIP_Timeout;
        private XTextBox.XTextBox xtbTransIP_Timeout;
        private System.Windows.Forms.Label lblTransSchanktisch;
        private XTextBox.XTextBox xtbTransSchanktisch;
        private System.Windows.Forms.Label lblTransPause;
        private XTextBox.XTextBox xtbTransPause;
        private System.Windows.Forms.Label lblTransArtikelNrRgDruck;
        private XTextBox.XTextBox xtbTransArtikelNrRgDruck;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransZiAktual;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransTouchAktual;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransFilialTCPIP;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransSchanktischBedAdd;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransSchanktischRgDruck;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransBdAnmErl;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransBdAbmErl;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransMinimieren;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransSchankkreditUmleiten;
        private System.Windows.Forms.Label lblTransSchankkreditUmleiten;
        private XTextBox.XTextBox xtbTransSchankkreditUmleiten;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransKreditHoechsteNr;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxTransKasse;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransKredit;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransStarten;
        private System.Windows.Forms.Label lblTransStarten;
        private XTextBox.XTextBox xtbTransStarten;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbTransPruefen;
        private System.Windows.Forms.Label lblTransPruefen;
        private XTextBox.XTextBox xtbTransPruefen_1;
        private XTextBox.XTextBox xtbTransPruefen_2;
        private XTextBox.XTextBox xtbTransPruefen_3;
        private System.Windows.Forms.Label lblTransKredit;
        private XTextBox.XTextBox xtbTransKredit_1;
        private XTextBox.XTextBox xtbTransKredit2_1;
        private XTextBox.XTextBox xtbTransKredit_2;
        private XTextBox.XTextBox xtbTransKredit2_2;
        private XTextBox.XTextBox xtbTransKredit_3;
        private XTextBox.XTextBox xtbTransKredit2_3;
        private XTextBox.XTextBox xtbTransKredit_4;
        private XTextBox.XTextBox xtbTransKredit2_4;
        private Infragistics.Win.Misc.UltraButton uBtnSpeichern;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
    }
}
