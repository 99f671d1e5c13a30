/*
 * Sets up a Windows Forms selection dialog that gathers filter input, such as dates, operators,
 * articles, tables, cards and chips, and holds the Stimulsoft report objects and Pervasive SQL
 * data objects that work on that input. The constructor stores the connection in static members
 * shared by every instance, derives the report folder from the data path, and lets
 * InitializeComponent create the designer controls. It then builds the custom grids, popups and
 * the invoice-type check list, all of which depend on those controls. Finally it hooks key
 * handling into the grouped controls. Enter then acts like the output button and Ctrl+X opens the
 * correction routine.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using Pervasive.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolTip;
using Stimulsoft.Report;
using Stimulsoft.Report.Export;
using kahelp;
using XTextBox;
using kalog;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using BtLib;


namespace ZENLAVIO
{
    public partial class formZENLAVIO : Form
    {        
        #region private variables

        private DateTime dtKassendatum;
        /// <summary>
        /// Static, so every instance of this form shares one connection. Each constructor call
        /// overwrites it, so creating a second form also changes the connection the first one sees.
        /// </summary>
        public static PsqlConnection _con;
        private string sSQL;
        private string sSQL_ZSaetze;
        private string sSQL_RgPos;
        private string sSQLfilter;
        private string sSQL_AnzGaeste;
        private string sAlleArtikelFilter;
        /// <summary>
        /// Static like _con. The constructor replaces it with a new command bound to the connection
        /// it was given.
        /// </summary>
        public static PsqlCommand cmd;
        /// <summary>
        /// Static data adapter, recreated by every constructor call and shared by all instances.
        /// </summary>
        public static PsqlDataAdapter _da;
        private DataSet _ds;
        private PsqlDataReader _dr;
        private string sDataPath;
        private string sReportPath;
        private string sPRSTART;
        private short retval;
        private StiReport rpt;
        private StiReport rptA4;
        private string sFileName;
        private string sFileNameA4;

        private bool bAusgabeAlsProtKette;
        private string sDrucker;
        private string sMailDirectoryTA;
        private bool bNurMail;

        /// <summary>
        /// Both strings are static and shared across instances; the constructor assigns sMyWSNR
        /// from its WSNR argument.
        /// </summary>
        public static string sKassendatum;
        public static string sMyWSNR;
        private string sFaName;
        private string sTextLautStammdaten1und2;

        private bool bAusgabe_A4;

        /// <summary>
        /// Static flag that starts as false and is shared by every instance of the form.
        /// </summary>
        public static bool bSB_Modus = false;

        private Point splash2location;
        /// <summary>
        /// Static helper object, assigned from the kahelp constructor argument and used there for
        /// window placement and the working directory.
        /// </summary>
        public static kahelp.clsKahelp help;
        private bool bAlreadyFocused;

        private formZENLAVIOinfoFormat frmInfoFormat;
        private formZENLAVIOgroup frmGroup;

        private UltraToolTipInfo toolTipInfoMinusbons;
        private UltraToolTipInfo toolTipAnzGaeste;
        private UltraToolTipInfo toolTipInfoZA;             // AndereZahlarten

        private ToolTip tooltipKarten;
        private ToolTip tooltipIK;
        private ToolTip tooltipMotive;
        private ToolTip tooltipLager;
        private ToolTip tooltipBMF;
        private ToolTip tooltipGroupOrder;

        private object[] oArrayFilter;
        private int iArtikelNr;
        private int iWG;
        private int iMwSt_KZ; // Mwst-Schlüssel
        private int iSondertisch; // Sondertisch zwischen 900 und 999
        /// <summary>
        /// The constructor creates this as eight rows by two columns and fills only column 0 with
        /// table numbers; column 1 stays null there.
        /// </summary>
        private object[,] oArraySondertischeMwSt; // 0: Sondertischinfo    1: dazugehöriger Mwst-Schlüssel

        private List<int> iListMwStKZ_WG;
        private List<int> iListMwStKZ;

        private bool bPauschalArtikel;
        private DataRow[] rowArrayPausch;
        private List<int> iListPauschalartikel;

        private DataTable tblArtikel;
        private DataSet _dsTischGr;
        private DataSet _dsKarten;
        private DataTable tblKartei;
        private DataTable tblWS;

        private UltraGrid ultraGridArtikel;
        private UltraGrid ultraGridTischGr;
        private UltraGrid ultraGridKarten;
        private UltraGrid ultraGridKartei;
        private UltraGrid ultraGridWS;
        private UltraListView ulvMotive;
        private UltraListView ulvIK;
        private UltraListView ulvLager;
        private UltraListView ulvZA;
        private UltraListView ulvRgArten;
        private int iULVcount;

        private UltraGroupBox uGroupBoxChip;
        private Label lblChipGruppe;
        private Label lblChipBenutzerNr;
        private Label lblChipPersonalNr;
        private Label lblChipSerienNr;
        private Label lblChipPreisKat;
        private Label lblChipBenutzerKat;
        private Label lblChipKostenstelle;
        private System.Windows.Forms.TextBox tbChipGruppe;
        private System.Windows.Forms.TextBox tbChipBenutzerNr;
        private System.Windows.Forms.TextBox tbChipPersonalNr;
        private System.Windows.Forms.TextBox tbChipSerienNr;
        private System.Windows.Forms.TextBox tbChipPreisKat;
        private System.Windows.Forms.TextBox tbChipBenutzerKat;
        private System.Windows.Forms.TextBox tbChipKostenstelle;
        private UltraCheckEditor ucbChipNurAufwertungen;
        private UltraCheckEditor ucbChipNurAbbuchungen;
        private UltraCheckEditor ucbChipNurGeloeschte;
        private UltraCheckEditor ucbChipNurNichtAbbuchen;
        private UltraCheckEditor ucbChipNurAbbuchen;
        private UltraCheckEditor ucbChipAusgabeArtikel;
        private UltraCheckEditor ucbChipAusgabeArtikelGesamt;
        private UltraCheckEditor ucbChipAusgabeChip;
        
        private UltraComboEditor uceChipGruppen;
        private UltraCheckEditor ucbChipAndere_ZA_beruecksichtigen;

        private UltraGroupBox uGroupBoxKompArt;
        private Label lblKompArtSort;
        private RadioButton rbKompArtSortNr;
        private RadioButton rbKompArtSortMenge;
        private RadioButton rbKompArtSortBrutto;
        private Button btnKompArtSort;

        private UltraCheckEditor ucbKompArtWE;
        private UltraCheckEditor ucbKompArtEK;
        private UltraCheckEditor ucbKompArtMengentabelle;
        private UltraCheckEditor ucbKompArtZugeordneteArtikel;
        private UltraCheckEditor ucbKompArtAlleArtikel;
        private UltraGroupBox uGroupBoxKompWG;

        private UltraCheckEditor ucbKompWG_NurSummen_WE;
        private UltraCheckEditor ucbKompWG_NurSummen_EK;
        
        private string sAusgabeSort;
        private List<double> dblListMwSt;   // Alle im Betrieb vorkommenden Mehrwertsteuersätze

        private DayOfWeek dayofweek;
        private List<string> sListWochentag;
        /// <summary>
        /// Holds just the character '0'; set up once in the constructor.
        /// </summary>
        private char[] chArray0;

        private List<int> iListStundenintervall;        // Für Anfang und Ende einer Volltagsauswertung
        private int iStundenintervall;                  // Benutzereingabe

        private DataTable tblPauschal;

        private double dblPauschalProzent;
        private double dblPauschalRestProzent;
        private double dblPauschalBrutto;
        private double dblPauschalNetto;
        private double dblPauschalMwStProzent;

        private bool bFassungEK_Preis = false;

        private DataRow row2;
        private DataRow row3;
        private DataView dv;

        private string sMessageFormat;
        private bool bBindestrich;

        private uint uiUltraGridKartei;

        private List<double> dblListGebGanzeOffene;

        // Für Eingabefilter // 20.10.2012 MODIF
        private string sBediener;
        /// <summary>
        /// Each input filter from here on uses the same three fields: the text as typed, a string
        /// array, and a two-dimensional array typed for the filtered value. That array is int for
        /// most filters, long for EAN, bon and chip user numbers, decimal for tables, and string
        /// for article codes, card index, chip personal and serial numbers.
        /// </summary>
        private string[] sArrayBediener;
        private int[,] iArrayBediener;

        private string sCommis;
        private string[] sArrayCommis;
        private int[,] iArrayCommis;

        private string sArtikel;
        private string[] sArrayArtikel;
        private int[,] iArrayArtikel;

        private string sArtikelKZ;
        private string[] sArrayArtikelKZ;
        private string[,] sArrayArtikelKZ2;

        private string sWgHaupt;
        private string[] sArrayWgHaupt;
        private int[,] iArrayWgHaupt;
        private List<int> iListWgHaupt;

        private string sWG;
        private string[] sArrayWG;
        private int[,] iArrayWG;

        private string sEAN;
        private string[] sArrayEAN;
        private long[,] i64ArrayEAN;

        private string sTisch;
        private string[] sArrayTisch;
        private decimal[,] decArrayTisch;

        private string sTischgruppe;
        private string[] sArrayTischgruppe;
        private int[,] iArrayTischgruppe;

        private string sBonRgNr;
        private string[] sArrayBonNr;
        private long[,] i64ArrayBonNr;

        /// <summary>
        /// The card filter breaks the three-field pattern. It uses two string lists, created empty
        /// in the constructor, plus separate all/none flags.
        /// </summary>
        private List<string> sListKarten;
        private List<string> sListKarten2;
        private bool bAlleKarten;
        private bool bKeineKarten;

        private string sKasse;
        private string[] sArrayKasse;
        private int[,] iArrayKasse;

        private string sBetrieb;
        private string[] sArrayBetrieb;
        private int[,] iArrayBetrieb;
        private List<int> iListBetrieb;

        private string sPreis;
        private string[] sArrayPreis;
        private int[,] iArrayPreis;

        private string sPreisebene;
        private string[] sArrayPreisebene;
        private int[,] iArrayPreisebene;

        private string sKartei;
        private string[] sArrayKartei;
        private string[,] sArrayKartei2;

        private string sZimmer;
        private string[] sArrayZimmer;
        private int[,] iArrayZimmer;

        private string sChipGruppe ;
        private string[] sArrayChipGruppe;
        private int[,] iArrayChipGruppe;

        private string sChipBenutzerNr;
        private string[] sArrayChipBenutzerNr;
        private long[,] i64ArrayChipBenutzerNr;

        private string sChipPersonalNr;
        private string[] sArrayChipPersonalNr;
        private string[,] sArrayChipPersonalNr2;

        private string sChipSerienNr;
        private string[] sArrayChipSerienNr;
        private string[,] sArrayChipSerienNr2;

        private string sChipPreisKat;
        private string[] sArrayChipPreisKat;
        private int[,] iArrayChipPreisKat;

        private string sChipBenutzerKat;
        private string[] sArrayChipBenutzerKat;
        private int[,] iArrayChipBenutzerKat;

        private string sChipKostenstelle;
        private string[] sArrayChipKostenstelle;
        private int[,] iArrayChipKostenstelle;

        /// <summary>
        /// Module switches start as false and stay false unless set later.
        /// </summary>
        private bool bModulLagerBasis = false;
        private bool bModulCC_Kiew = false;

        private int iMengeNachkomma;
        private int iBetragNachkomma;

        private bool bKorrMoeglich = false;
        private bool bKorr = false;

        private DateTime dtKorrDatumVon;    // 20.03.2013 MODIF Korrektur
        private DateTime dtKorrDatumBis;

        private formZENLAVIOkorr formKorr;   // Korrektur formular
        private int iKorr;                  // Feldname für Bedingungen für Korrektur

        /// <summary>
        /// Starts at 0 for every new form instance.
        /// </summary>
        private int iPasswortEbeneAktiv = 0;

        /* 30.10.2024 ANFANG */
        private Int32 iAuswFrueherNurChefTage;
        private string sAuswFrueherNurChefAusnahmen;
        /* 30.10.2024 ENDE */

        /* 15.09.2025 ANFANG Monatsauswertungen - merken, ob Filter "von-bis" ODER Monatsauswahl */
        private int iMonatsauswertungenFilterIndex;  // 0 = von-bis aktiv / 1 = Monat aktiv
        /* 15.09.2025 ENDE Monatsauswertungen - merken, ob Filter "von-bis" ODER Monatsauswahl */
        

        #endregion private variables

        #region public variables

        public Form _formParent;

        /// <summary>
        /// Read-only view of bKorr. Only this class can change the correction flag, and other code
        /// can only query it.
        /// </summary>
        public bool Korr
        {
            get
            {
                return bKorr;
            }
        }

        /// <summary>
        /// Getter only. The field has no initializer and the constructor does not set it, so it
        /// reads as DateTime.MinValue until it is assigned.
        /// </summary>
        public DateTime KorrDatumVon
        {
            get
            {
                return dtKorrDatumVon;
            }
        }

        /// <summary>
        /// Same rule as KorrDatumVon: read-only, and DateTime.MinValue until the field is assigned.
        /// </summary>
        public DateTime KorrDatumBis
        {
            get
            {
                return dtKorrDatumBis;
            }
        }

        #endregion public variables

        #region Initialize

        // Initialize Splash-Bildschirm
        private PictureBox pictureBoxSplash = null;
        private RadioButton rb2Aktuell;
        private RadioButton rb5Aktuell;
        private IContainer components = null;
        #region Menues init
        private MenuStrip menuStrip1;
        private ToolStripMenuItem dateiToolStripMenuItem;
        #endregion Menues init

        #region Controls
        private UltraGroupBox uGroupBoxAusgabe;
        private RadioButton rbAusgabeDrucker;
        private RadioButton rbAusgabeBildschirm;
        private Label lblAusgabe;
        private ToolStripMenuItem filtereinstellungenToolStripMenuItem;
        private UltraLabel ultraLabel3;
        private UltraDateTimeEditor udtDatumBis;
        private UltraDateTimeEditor udtDatumVon;
        private UltraDateTimeEditor udtZeitBis;
        private UltraDateTimeEditor udtZeitVon;
        private UltraLabel ultraLabel1;
        private UltraComboEditor uceWochentag;
        private UltraCheckEditor ucbUhrzeitAnfangEndeDatum;
        private UltraLabel ultraLabel2;
        private UltraGroupBox uGroupBoxAuswahl2;
        private RadioButton rb2Preisaenderungen;
        private RadioButton rb2Minusbons;
        private RadioButton rb2AlleBons;
        private Button btnBMF_Explorer;
        private RadioButton rb2RgPos;
        private RadioButton rb2Sammeltisch;
        private RadioButton rb2Chipgruppen;
        private RadioButton rb2Chipdetails;
        private RadioButton rb2Rg;
        private RadioButton rb2BMF;
        private RadioButton rb2Abverkauf;
        private RadioButton rb2Lager;
        private RadioButton rb2Zimmer;
        private FolderBrowserDialog folderBrowserDialog1;
        private UltraGroupBox uGroupBoxAuswahl3;
        private UltraCheckEditor ucb3Schankbediener;
        private UltraCheckEditor ucb3Kredit;
        private UltraCheckEditor ucb3Debit;
        private UltraCheckEditor ucb3Kassenbon;
        private UltraGroupBox uGroupBoxAuswahl1;
        private UltraGroupBox uGroupBoxAuswahl4;
        private UltraCheckEditor ucb4NurUmsNeutral;
        private UltraCheckEditor ucb4UmsNeutral;
        private UltraCheckEditor ucb4FA;
        private UltraCheckEditor ucb4SC;
        private UltraCheckEditor ucb4NurPauschal;
        private UltraCheckEditor ucb4AI;
        private UltraCheckEditor ucb4KU;
        private UltraCheckEditor ucb4EV;
        private UltraCheckEditor ucb4BR;
        private UltraCheckEditor ucb4VW;
        private UltraCheckEditor ucb4PE;
        private UltraCheckEditor ucb4BS;
        private UltraDropDownButton uDropDownBtnZA;
        private UltraPopupControlContainer upccZA;
        private UltraGroupBox uGroupBoxAuswahl5;
        private RadioButton rb5kompWG;
        private RadioButton rb5chron;
        private RadioButton rb5kompArtikel;
        private Panel panel1;
        private System.Windows.Forms.TextBox tbArtikel;
        private UltraLabel ultraLabel4;
        private UltraLabel ultraLabel5;
        private System.Windows.Forms.TextBox tbBediener;
        private UltraDropDownButton uDropDownBtnKarten;
        private UltraDropDownButton uDropDownBtnArtikel;
        private UltraComboEditor uceWG;
        private UltraComboEditor uceBetriebe;
        private UltraComboEditor uceLagerVon;
        private UltraComboEditor uceBediener;
        private UltraPopupControlContainer upccKarten;
        private UltraPopupControlContainer upccArtikel;
        private UltraLabel ultraLabel10;
        private UltraLabel ultraLabel9;
        private UltraLabel ulblLagerVon;
        private UltraLabel ultraLabel7;
        private System.Windows.Forms.TextBox tbBetrieb;
        private UltraLabel ultraLabel6;
        private System.Windows.Forms.TextBox tbWG;
        private UltraLabel ulblTischGruppen;
        private System.Windows.Forms.TextBox tbTischgruppen;
        private UltraLabel ulblBonRgNr;
        private System.Windows.Forms.TextBox tbBonRgNr;
        private UltraLabel ulblTisch;
        private System.Windows.Forms.TextBox tbTisch;
        private UltraLabel ultraLabel11;
        private System.Windows.Forms.TextBox tbCommis;
        private UltraDropDownButton uDropDownBtnKartei2;
        private UltraLabel ultraLabel20;
        private System.Windows.Forms.TextBox tbKartei;
        private UltraLabel ultraLabel19;
        private System.Windows.Forms.TextBox tbPreisebene;
        private UltraLabel ultraLabel18;
        private System.Windows.Forms.TextBox tbPreis;
        private UltraLabel ultraLabel17;
        private System.Windows.Forms.TextBox tbKasse;
        private UltraLabel ultraLabel16;
        private System.Windows.Forms.TextBox tbEAN;
        private UltraLabel ultraLabel15;
        private System.Windows.Forms.TextBox tbArtikelKZ;
        private UltraPopupControlContainer upccKartei;
        private XTextBox.XTextBox xtbStunden;
        private UltraLabel ulblGastNr;
        private System.Windows.Forms.TextBox tbGastnummer;
        private UltraLabel ultraLabel21;
        private System.Windows.Forms.TextBox tbZimmer;
        private UltraComboEditor uceLagerAuf;
        private UltraLabel ulblLagerAuf;
        private UltraDropDownButton uDropDownBtnWS;
        private UltraPopupControlContainer upccWS;
        private UltraDropDownButton uDropDownBtnIK;
        private UltraPopupControlContainer upccIK;
        private UltraToolTipManager ultraToolTipManager1;
        private UltraCheckEditor ucb5Diagramm;
        private UltraCheckEditor ucbStundenintervall;
        private UltraCheckEditor ucb2Rg_Positionen;
        private UltraLabel ulblKassendatum;
        private System.Windows.Forms.TextBox tbTitel;
        private UltraLabel ultraLabel24;
        private UltraCheckEditor ucbUebung;
        private UltraDropDownButton uDropDownBtnChip;
        private UltraPopupControlContainer upccChip;
        private UltraDropDownButton uDropDownBtn5kompWG_NurSummen;
        private UltraDropDownButton uDropDownBtn5kompArt;
        private UltraPopupControlContainer upccKompArt;
        private UltraPopupControlContainer upccKompWG;
        private ToolStripMenuItem standardeinstellungenLadenToolStripMenuItem;
        private UltraCheckEditor ucbKarten;
        private ToolStripMenuItem infoEingabeformatToolStripMenuItem;
        private UltraDropDownButton uDropDownBtnLager;
        private UltraPopupControlContainer upccLager;
        private Label lblBMF_Journal;
        private UltraCheckEditor ucb5GrafBeil;
        private PictureBox pictureBox2;
        private PictureBox pictureBox6;
        private PictureBox pictureBox5;
        private PictureBox pictureBox4;
        private PictureBox pictureBox3;
        private PictureBox pictureBox1;
        private PictureBox pictureBox17;
        private PictureBox pictureBox16;
        private PictureBox pictureBox15;
        private PictureBox pictureBox14;
        private PictureBox pictureBox13;
        private PictureBox pictureBox12;
        private PictureBox pictureBox11;
        private PictureBox pictureBox10;
        private PictureBox pictureBox9;
        private PictureBox pictureBox8;
        private PictureBox pictureBox7;
        private Label label1;
        private RadioButton rb2CC_Kiew;
        private UltraCheckEditor ucb4AlleKeine;
        private UltraLabel ulblKorr;
        private RadioButton rb2Gaeste;
        private UltraCheckEditor ucb2Rg_Namen;
        private UltraDropDownButton uDropDownBtnTischGr;
        private UltraPopupControlContainer upccTischGr;
        private RadioButton rb5NurSummen;
        private RadioButton rb2Stornos;
        private UltraDropDownButton uDropDownBtnKartei;
        private UltraComboEditor uceWgHaupt;
        private PictureBox pictureBox18;
        private UltraLabel ultraLabel8;
        private System.Windows.Forms.TextBox tbWgHaupt;
        private UltraCheckEditor ucb5kompWGgrupp;
        private Button btnAusgabe;
        private Button btnSchliessen;
        private UltraDropDownButton uDropDownBtnMotive;
        private UltraPopupControlContainer upccMotive;
        private UltraCheckEditor ucb2Stornogrund;
        private UltraCheckEditor ucb2PLZ_gruppSummen;
        private Button btnGruppierung;
        private UltraCheckEditor ucbOffline;
        private Button btnOfflineInfo;
        private UltraDropDownButton uDropDownBtnRgArten;
        private UltraPopupControlContainer upccRgArten;
        #endregion Controls

        /// <summary>
        /// Builds the dialog in a fixed order. Data objects and the report path come first, then
        /// the designer controls, then everything that reads those controls: grids, popups, the BMF
        /// label, key hooks and the invoice-type list. Moving any control access above
        /// InitializeComponent would hit fields that are still null.
        /// </summary>
        public formZENLAVIO(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent,bool ShowGUI)
        {

            // Overwrites the static connection for all instances before the shared command is
            // bound to it.
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            // Every query run through the shared command gets this timeout, because it is set on
            // the single static command object.
            cmd.CommandTimeout = 60000;

            // These containers do not depend on any control, so creating them before
            // InitializeComponent is harmless.
            _da = new PsqlDataAdapter();
            _ds = new DataSet();
            tblArtikel = new DataTable();
            _dsKarten = new DataSet();
            tblWS = new DataTable();

            sDataPath = DataPath;
            // 31.01.2013 MODIF
            sReportPath = sDataPath.Remove( sDataPath.ToUpper().LastIndexOf( "PSQL" ) ) + "Reports\\";
            sPRSTART = PRSTART;
            
            help=kahelp;
            sMyWSNR = WSNR;

            // Plain WinForms tooltips created before the designer controls exist. Only tooltipBMF
            // gets its text in this constructor, once lblBMF_Journal is available.
            tooltipKarten = new ToolTip();
            tooltipIK = new ToolTip();
            tooltipMotive = new ToolTip();
            tooltipLager = new ToolTip();
            tooltipBMF = new ToolTip();
            tooltipGroupOrder = new ToolTip();

            _formParent = formParent;
            // Window state, location and size are handed to the helper only when ShowGUI is true.
            // This happens before InitializeComponent runs, and the parent form is passed along.
            if (ShowGUI)
            {
                help.SetWindowStateLocationSize(true, _formParent, this);
            }
            // Creates the designer controls. Every statement below this line relies on them being
            // set.
            InitializeComponent();

            // Each routine prepares one of the privately declared grids. They run after
            // InitializeComponent so that any designer control they touch already exists.
            ultraGridArtikel_Initialize();
            ultraGridTischGr_Initialize();
            ultraGridKarten_Initialize();
            ultraGridKartei_Initialize();
            ultraGridWS_Initialize();

            // Makes the weekday combo show each entry's image next to its text.
            uceWochentag.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
            menuStrip1.BackColor = Color.FromArgb(231, 235, 239);
            infoEingabeformatToolStripMenuItem.ForeColor = Color.FromArgb(53, 79, 112);
            sMessageFormat = "Die Eingabezeichenfolge hat das falsche Format!";
            // Tooltips managed by ultraToolTipManager1 appear at once instead of after the usual
            // hover delay.
            ultraToolTipManager1.InitialDelay = 0;
            // Weekday selection starts at Sunday.
            dayofweek = DayOfWeek.Sunday;
            sListWochentag = new List<string>();
            chArray0 = new char[] { '0' };
            sListKarten = new List<string>();
            sListKarten2 = new List<string>();

            // 08.02.2013 MODIF
            iListStundenintervall = new List<int>();
            iListPauschalartikel = new List<int>();
            tblPauschal = new DataTable();

            // Eight special tables, numbered 990 to 999 except 995 and 997. Row i holds the table
            // number in column 0, and its VAT key in column 1 is not filled here.
            oArraySondertischeMwSt = new object[8, 2];
            oArraySondertischeMwSt[0, 0] = 990;
            oArraySondertischeMwSt[1, 0] = 991;
            oArraySondertischeMwSt[2, 0] = 992;
            oArraySondertischeMwSt[3, 0] = 993;
            oArraySondertischeMwSt[4, 0] = 994;
            oArraySondertischeMwSt[5, 0] = 996;
            oArraySondertischeMwSt[6, 0] = 998;
            oArraySondertischeMwSt[7, 0] = 999;

            // Runs after the grids and lists above are created, since the popups are built around
            // those objects.
            Initialize_PopupControls();

            // The folder dialog starts in the helper's working directory. The label text and its
            // tooltip show the same path, so all three agree until the user picks another folder.
            folderBrowserDialog1.SelectedPath = help.WorkingDirectory;
            lblBMF_Journal.Text = help.WorkingDirectory;
            tooltipBMF.SetToolTip( lblBMF_Journal, folderBrowserDialog1.SelectedPath );
            // Hooks the key handler once. Calling KeyDownEvent a second time would attach the
            // handler again, and every key would then be handled twice.
            KeyDownEvent();

            // 20.03.2013 MODIF Korrektur
            frmGroup = new formZENLAVIOgroup();

            // 08.02.2016 MODIF #S-1310 RechnungsArt 
            ulvRgArten = new UltraListView();
            ulvRgArten.View = UltraListViewStyle.List;
            ulvRgArten.ViewSettingsList.MultiColumn = false;            
            ulvRgArten.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
            ulvRgArten.ViewSettingsList.ImageSize = Size.Empty;   // 12.1.2016 MODIF Not displaying item images

            // Reads the colour and width from the designer's drop-down button, so this must follow
            // InitializeComponent. The list then matches the button it drops down from.
            ulvRgArten.Appearance.ForeColor = uDropDownBtnRgArten.Appearance.ForeColor;
            ulvRgArten.ItemActivating += ulvRgArten_ItemActivating;  // due bug in Infrag Fr., ItemChecked event does not trigger when left click oin checkbox !
            ulvRgArten.Leave += ulvRgArten_Leave;
            ulvRgArten.Width = uDropDownBtnRgArten.Width;
            ulvRgArten.Height = 60;

            // 17.02.2016 Wie auch bei den Zahlarten wird die Numerierung des UltralistViews als 'Schlüssel genutzt
            // bspw. liefert der .item index '0' und der key ist '0' auch wenn der die angezeigten Namen verändert werden sollen
            ulvRgArten.Items.Add("0", "Normale Rechnungen"); // .Schlüssel "0"
            ulvRgArten.Items.Add("1", "Lieferscheine"); // Schlüssel "1"
            ulvRgArten.Items.Add("2", "Sammelrechnungen");
            // Chains button, popup container and list view. Opening the button's drop-down shows
            // the three checkable invoice types.
            upccRgArten.PopupControl = ulvRgArten;
            uDropDownBtnRgArten.PopupItemProvider = upccRgArten;
        }

        /// <summary>
        /// Walks the control tree only two levels deep. For each Panel on the form it hooks the
        /// children of its UltraGroupBox children, and for each UltraGroupBox placed directly on
        /// the form it hooks that box's children. Controls placed straight on a panel, directly on
        /// the form, or nested deeper do not get the handler.
        /// </summary>
        private void KeyDownEvent()
        {
            foreach( Control c in this.Controls )
            {
                if( c is Panel )
                {
                    foreach( Control f in c.Controls )
                    {
                        // Only group boxes inside a panel are searched; other controls on the
                        // panel are skipped.
                        if( f is UltraGroupBox )
                        {
                            foreach( Control i in f.Controls )
                            {
                                i.KeyDown += new KeyEventHandler( control_KeyDown );
                            }
                        }
                    }
                }
                if( c is UltraGroupBox )
                {
                    foreach( Control m in c.Controls )
                    {
                        m.KeyDown += new KeyEventHandler( control_KeyDown );
                    }
                }
            }
        }

        /// <summary>
        /// Shared KeyDown handler for the hooked controls. Enter is checked first. If Enter arrives
        /// while the output button is disabled, nothing happens, because the else branch only
        /// reacts to Ctrl+X.
        /// </summary>
        private void control_KeyDown( object sender, KeyEventArgs e )
        {
            if( e.KeyCode == Keys.Enter && btnAusgabe.Enabled )
            {
                // Calls the click handler directly with a new EventArgs, so Enter runs exactly the
                // same output path as a click. The Enabled check keeps Enter from bypassing a
                // disabled button.
                btnAusgabe_Click( btnAusgabe,new EventArgs() );
            }
            // 20.03.2013 MODIF Korrektur
            else if( e.Control && e.KeyCode == Keys.X )
            {
                // Marks the key as handled before opening the correction routine, so Ctrl+X is
                // reported as consumed by this handler.
                e.Handled = true;
                Korrektur();
            }
        }
        #endregion Initialize
    }
}
