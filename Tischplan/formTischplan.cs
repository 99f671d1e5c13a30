/*
 * Holds the state of a table-plan window: the database connection and one shared command, lists of
 * rooms, tables, guests, labels and graphics, layout sizes, and the selected room and table. The
 * constructor copies the parent window's geometry, sets defaults and builds the occupied-tables
 * room button. Read-only properties expose the selected room number, table number, table name and
 * order card ID to the caller. The public cmd and the static help and dtInput fields are also used
 * by formTischplanRes, so those dialogs and this form share them.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO.Ports;
using System.Threading;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Ordercard;
using NFCReader;
using BtLib;

namespace Tischplan
{
    public partial class formTischplan : System.Windows.Forms.Form
    {
        #region *** VARIABLEN ***
        /// <summary>
        /// Connection handed in by the caller. The constructor binds cmd to it without opening it.
        /// </summary>
        private PsqlConnection _con;
        private string sSQL;

        /// <summary>
        /// Public so that formTischplanRes runs its UPDATE through this same command. Because every
        /// user shares one parameter collection, each caller clears Parameters before adding its
        /// own, as formTischplanRes does.
        /// </summary>
        public PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private DataSet _ds;
        private PsqlDataReader _dr;
        private string sDataPath;
        private string sPRSTART;
        private string sMyWSNR;
        /// <summary>
        /// Read once from the creating thread's culture when the form is built. TischNr strips this
        /// separator, and btnDecSep shows it, so both stay consistent only while the thread culture
        /// does not change afterwards.
        /// </summary>
        private string sDecSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        private string sGroupSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Static fields are shared by every formTischplan instance. A second form overwrites help,
        /// the size factors, pen, dtInput and bSB_Modus for all of them.
        /// </summary>
        public static kahelp.clsKahelp help;

        private string sIxvazaAendGUID;

        private System.Collections.Generic.List<clsRaum> ListRaeume;
        private int iRaeumeMax;
        private clsRaum RaumAktuell;
        /// <summary>
        /// Source of the RaumNr property, which pads it to two digits.
        /// </summary>
        private int iLetzterRaum;

        /// <summary>
        /// Created empty in the constructor.
        /// </summary>
        private System.Collections.Generic.List<clsTischButton> ListTische;

        private System.Collections.Generic.List<clsZimmer> ListZimmer;
        private System.Collections.Generic.List<clsRaum> ListZimmerRaeume;

        /// <summary>
        /// Created empty in the constructor, as is ListGaesteNichtAnzeigen below.
        /// </summary>
        private System.Collections.Generic.List<clsGaeste> ListGaesteAnzeigen;
        private System.Collections.Generic.List<clsGaeste> ListGaesteNichtAnzeigen;
        private System.Collections.Generic.List<clsRaum> ListGaesteRaeume;

        /// <summary>
        /// Stays null until the constructor creates it just before RaumAnlegen(4, true). The
        /// BtnBelTi* getters read element 0 and return 0 while it is null or empty.
        /// </summary>
        private System.Collections.Generic.List<clsRaum> ListBelTischeRaeume;
        private int iCountBelTische;
        private bool bRefreshBelTische;

        private System.Collections.Generic.List<clsLabel> ListLabels;
        private System.Collections.Generic.List<clsGrafik> ListGrafik;

        // Resize
        private enumControlResize ResizeMode;
        private Size sizeBeforeResize;
        private Size sizeTischButtons;
        private Font fontTischButtons;
        private Size sizeThis;
        private Size sizeThisCompare;
        private Size sizePanelLeft;
        private Control ctrlAktuell;

        /// <summary>
        /// The constructor sets this to 49, iMaxGaZiBelTiRaeume to 10 and iTischButtonsPadding to
        /// 2.
        /// </summary>
        private int iMaxTischeProSeite;
        private int iMaxGaZiBelTiRaeume;
        private int iTischButtonsPadding;

        /// <summary>
        /// Set to true as one of the last steps of the constructor.
        /// </summary>
        private bool bErsterAufruf;

        private int iRaumPosition;
        private System.Collections.Generic.List<int> iListErlaubteRaeume;
        private System.Collections.Generic.List<int> iListPseudozimmer;

        /// <summary>
        /// Start at 1 in the constructor, meaning unscaled. They are static so other classes can
        /// read the current scale.
        /// </summary>
        public static double dblWidthFaktor;
        public static double dblHeightFaktor;

        private bool bJederAufJedenTisch;
        private int iGaesteSortKurzbezSammeltischNachname;
        private long i64TischsucheAbNr;
        private bool bZimmerUebersicht;
        private int iTischFarbeTimeout;
        /// <summary>
        /// Starts at the construction time, set in the constructor.
        /// </summary>
        private DateTime dtTischFarbeTimeout;
        private bool bBedStammgAnzeigen;
        private bool bBedTischVerschieben;
        private bool bBedUebung;
        private bool bSammelmodus;
        private bool bKellnerschloss;

        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxRaum;
        private System.Windows.Forms.Button btnRaumAnlegen;
        private System.Windows.Forms.Button btnRaumBearbeiten;
        private System.Windows.Forms.Button btnRaumLoeschen;
        private System.Windows.Forms.Button btnRaumBeenden;
        #endregion

        #region *** RAUM-BEARBEITEN VARIABLEN ***
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxRaumBearb;

        // Labels
        private System.Windows.Forms.Label lblRaumBearbName;
        private System.Windows.Forms.Label lblRaumBearbFore;
        private System.Windows.Forms.Label lblRaumBearbBack;
        private System.Windows.Forms.Label lblRaumBearbFontSize;
        private System.Windows.Forms.Label lblRaumBearbRaumPosition;
        // TextBox
        private System.Windows.Forms.TextBox tbRaumBearbName;
        // Farbe
        private Infragistics.Win.UltraWinEditors.UltraColorPicker uColorPickerRaumFore;
        private Infragistics.Win.UltraWinEditors.UltraColorPicker uColorPickerRaumBack;
        // Combo
        private System.Windows.Forms.ComboBox comboRaumBearbFontSize;
        // Num
        private XTextBox.XTextBox xtbRaumBearbRaumPosition;
        // Buttons
        private System.Windows.Forms.Button btnRaumBearbOK;
        private System.Windows.Forms.Button btnRaumBearbAbbrechen;
        #endregion

        #region *** TISCH-BEARBEITEN VARIABLEN ***
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxTisch;
        private System.Windows.Forms.Button btnTischAnlegen;
        private System.Windows.Forms.Button btnLabelAnlegen;
        private System.Windows.Forms.Label lblLabelAnlegenText;
        private System.Windows.Forms.TextBox tbLabelAnlegenText;
        private System.Windows.Forms.CheckBox cbLabelAnlegenFontBold;
        private System.Windows.Forms.Button btnTischLabelBearbeiten;
        private System.Windows.Forms.Button btnTischLabelLoeschen;
        private System.Windows.Forms.Button btnTischMenuBeenden;
        private System.Windows.Forms.Label lblTischAnlegenWidth;
        private System.Windows.Forms.Label lblTischAnlegenHeight;
        private XTextBox.XTextBox xtbTischAnlegenBreite;
        private XTextBox.XTextBox xtbTischAnlegenHoehe;
        private System.Windows.Forms.CheckBox cbTischAnlegenZusatz;

        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxTischBearb;
        private System.Windows.Forms.Label lblTischBearbNr;
        private System.Windows.Forms.Label lblTischBearbFore;
        private System.Windows.Forms.Label lblTischBearbBack;
        private System.Windows.Forms.Label lblTischBearbFontSize;
        private System.Windows.Forms.Label lblTischBearbBreite;
        private System.Windows.Forms.Label lblTischBearbHoehe;
        private System.Windows.Forms.Label lblTischBearbWinkel;
        private System.Windows.Forms.Label lblTischBearbWinkel2;
        private System.Windows.Forms.Label lblTischBearbUebern;
        private XTextBox.XTextBox xtbTischBearbNr;
        private XTextBox.XTextBox xtbTischBearbBreite;
        private XTextBox.XTextBox xtbTischBearbHoehe;
        private XTextBox.XTextBox xtbTischBearbWinkel;
        private Infragistics.Win.UltraWinEditors.UltraColorPicker uColorPickerTischFore;
        private Infragistics.Win.UltraWinEditors.UltraColorPicker uColorPickerTischBack;
        private System.Windows.Forms.ComboBox comboTischBearbFontSize;
        private System.Windows.Forms.CheckBox cbTischBearbFontBold;
        private System.Windows.Forms.CheckBox cbTischBearbZusatz;
        private System.Windows.Forms.CheckBox cbTischBearbRund;
        private System.Windows.Forms.CheckBox cbTischBearbUebernAlleKeine;
        private System.Windows.Forms.CheckBox cbTischBearbUebernSize;
        private System.Windows.Forms.CheckBox cbTischBearbUebernColors;
        private System.Windows.Forms.CheckBox cbTischBearbUebernFontSizeBold;
        private System.Windows.Forms.CheckBox cbTischBearbUebernRundWinkel;
        private System.Windows.Forms.Label lblLabelBearbText;
        private System.Windows.Forms.TextBox tbLabelBearbText;
        private System.Windows.Forms.Button btnTischBearbOK;
        private System.Windows.Forms.Button btnTischBearbAbbrechen;
        private System.Windows.Forms.Label lblTischBearbeitenUebern;
        private System.Windows.Forms.Label lblTischBearbeitenInfo;

        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxGrafik;
        private System.Windows.Forms.Label lblGrafikFileName;
        private System.Windows.Forms.Button btnGrafikAnlegen;
        private System.Windows.Forms.Button btnGrafikBearbeiten;
        private System.Windows.Forms.Label lblGrafikSizeMode;
        private System.Windows.Forms.ComboBox comboGrafikSizeMode;
        private System.Windows.Forms.Button btnGrafikSizeModeInfo;
        private System.Windows.Forms.Label lblGrafikInfo;
        private System.Windows.Forms.Button btnGrafikLoeschen;
        private System.Windows.Forms.Button btnGrafikMenuBeenden;
        #endregion

        #region *** VERSCHIEBEN VARIABLEN ***
        private System.Collections.Generic.List<Label> ListLabelRasterHor;
        private System.Collections.Generic.List<Label> ListLabelRasterVert;

        private bool bVerschieben;

        private int iTischAndocken;
        /// <summary>
        /// The constructor sets iTischAndockenBeiPx to 3 and iTischAndockenRaster to 10.
        /// </summary>
        private int iTischAndockenBeiPx;
        private int iTischAndockenRaster;

        private System.Windows.Forms.Label lblTischZeichnenVerschieben;
        private Color colorRasterDunkel;
        private Color colorRasterHell;
        private Color colorRasterRot;
        private Size sizeRasterCompare;

        private System.Windows.Forms.Timer timerVerschiebenRaster;
        private int iTimerVerschiebenRasterIndex;

        private Point locMouseDownAbs;
        private Point locMouseDownRel;
        private System.Windows.Forms.Panel panelTischPanelMouseMove;
        #endregion

        #region *** RESERVIERUNG VARIABLEN ***
        private bool bResInfo;
        private bool bResSchnell;
        /// <summary>
        /// Dialog type whose Refresh property reports whether a reservation was set to arrived
        /// during its last showing.
        /// </summary>
        private formTischplanRes formTischplanRes;
        private bool bRefreshRes;
        #endregion

        #region *** UHR ***
        private formTischname frmTischname;
        #endregion

        #region *** INDIVIDUALISIERUNG ***
        private int iBedNr;
        private int iCommisBedNr;
        #endregion

        #region *** LETZTE BON ***
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridLetzteBon;
        private System.Data.DataTable tblLetzteBon;
        #endregion

        #region *** GALVONIA_NFC ***
        private frmOrdercard formOrdercard;
        private bool bOrdercardAktiv;
        private bool bGalvoniaNFC_Aktiv;
        private bool bGalvoniaNFC_Num;
        private int iOrdercardCOM;
        private int iOrdercardBaud;
        private NFCReader.NFCReader formGalvoniaNFC;
        private SetTextDelegate _setText;
        #endregion

        /// <summary>
        /// Public. The constructor reads its WindowState, Location and Size, so it must not be
        /// null.
        /// </summary>
        public System.Windows.Forms.Form _formParent;
        private bool bAlreadyFocused;
        /// <summary>
        /// The constructor sets this to 10.
        /// </summary>
        private int iTischMinWidthHeight;

        public static System.Drawing.Pen pen;

        #region *** RESERVIERUNG ***
        private bool bTischreservierung;
        private int iAbmeldenNachMinuten;
        /// <summary>
        /// Static, so every formTischplan and formTischplanRes writes the same value.
        /// formTischplanRes sets it to DateTime.Now on each of its button clicks.
        /// </summary>
        public static DateTime dtInput;
        #endregion

        #region *** SB_MODUS - SPEICHERBON ***
        /// <summary>
        /// Static and therefore shared across instances, like help and pen.
        /// </summary>
        public static bool bSB_Modus; // Modus: Speicherbon
        #endregion

        /// <summary>
        /// InitializeComponent must run first, because later steps read panelRight, panelBottom,
        /// btnDecSep and dtPickerRes. The connection, kahelp and formParent arguments are stored as
        /// given, and formParent must be non-null because its geometry is read at once.
        /// </summary>
        public formTischplan(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, System.Windows.Forms.Form formParent)
        {
            InitializeComponent();
            // Parameter merken
            _con = con;
            sDataPath = DataPath;
            sPRSTART = PRSTART;
            // A single command object shared by the form. It is bound to the connection passed in,
            // which the form does not open or own here.
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            // CommandTimeout is in seconds, so 60000 allows about 16.7 hours before a command on
            // the shared connection is abandoned.
            cmd.CommandTimeout = 60000;
            _da = new PsqlDataAdapter();
            _ds = new DataSet();
            sMyWSNR = WSNR;
            _formParent = formParent;
            // Fenstergrösse
            WindowState = _formParent.WindowState;
            Location = _formParent.Location;
            Size = _formParent.Size;
            // Variablen init
            iTischAndockenBeiPx = 3;
            iTischAndockenRaster = 10;
            iTischMinWidthHeight = 10;
            // The static help is overwritten by each new instance. formTischplanRes reports its
            // errors through formTischplan.help.
            help = kahelp;
            ListRaeume = new System.Collections.Generic.List<clsRaum>();
            // At most 12 regular rooms are offered.
            iRaeumeMax = 12;
            ListZimmer = new System.Collections.Generic.List<clsZimmer>();
            ListGaesteAnzeigen = new System.Collections.Generic.List<clsGaeste>();
            ListGaesteNichtAnzeigen = new System.Collections.Generic.List<clsGaeste>();
            ListTische = new System.Collections.Generic.List<clsTischButton>();
            // Listen
            ListZimmerRaeume = new System.Collections.Generic.List<clsRaum>();
            ListGaesteRaeume = new System.Collections.Generic.List<clsRaum>();
            ListLabels = new System.Collections.Generic.List<clsLabel>();
            ListGrafik = new System.Collections.Generic.List<clsGrafik>();
            // Allgemein
            iMaxTischeProSeite = 49;
            iMaxGaZiBelTiRaeume = 10;
            iTischButtonsPadding = 2;
            dblWidthFaktor = 1;
            dblHeightFaktor = 1;
            // Computed after InitializeComponent and after Size is copied from the parent. It
            // therefore reflects the parent's size minus the right and bottom panels at
            // construction time, not any later resize.
            sizePanelLeft = new Size(Width - panelRight.Width, Height - panelBottom.Height);
            // Shows the culture's decimal separator, such as "," under a German culture or "."
            // under an English one.
            btnDecSep.Text = sDecSep;
            // ListBelTischeRaeume
            ListBelTischeRaeume = new System.Collections.Generic.List<clsRaum>();
            // This runs after ListBelTischeRaeume is created, because RaumAnlegen(4, true) fills
            // that list. Reordering the two lines would hand it a null list.
            RaumAnlegen(4, true);
            // Placed after RaumAnlegen, so this top position is the last one written in the
            // constructor.
            dtPickerRes.Top = 3;

            // Erster Aufruf
            bErsterAufruf = true;
            // TischFarbeTimeout
            dtTischFarbeTimeout = DateTime.Now;
            // A new 4-pixel Ivory pen is assigned to the static field on every construction,
            // replacing the pen any earlier instance had created.
            pen = new System.Drawing.Pen(Color.Ivory, 4);
        }

        // Getter Properties
        // Rückgabewert der Form
        public enumReturnValue ReturnValue
        {
            // Returns returnValue, which the constructor never sets. It reads as the enum's
            // default value until other code assigns it.
            get { return returnValue; }
        }
        // Raumnummer
        public string RaumNr
        {
            // Room number as a two-digit string, such as 3 giving "03". Values of 100 or more are
            // not truncated and come out longer than two characters.
            get { return iLetzterRaum.ToString().PadLeft(2, '0'); }
        }
        // Tischnummer ohne Dezimaltrennzeichen
        public string TischNr
        {
            // dblTischNr is formatted to 14 integer digits and 2 decimals, then the culture's
            // decimal separator is removed, giving a fixed 16-digit string. For example 12.5
            // becomes "0000000000001250" with either "." or "," as separator. The format pattern
            // uses "." as the invariant placeholder, so the output holds the current culture's
            // separator, which is why sDecSep is what gets removed.
            get { return dblTischNr.ToString("00000000000000.00").Replace(sDecSep, string.Empty); }
        }
        // Tischname
        public string TischName
        {
            // sTischname is a string field, so this returns null while nothing has assigned it.
            // OrdercardID below behaves the same way.
            get { return sTischname; }
        }
        // OrdercardID
        public string OrdercardID
        {
            get { return sOrdercardID; }
        }
        // BtnBelTiTop
        public int BtnBelTiTop
        {
            // These three getters return 0 while ListBelTischeRaeume is null or empty, so callers
            // can read them before the occupied-tables room button exists.
            get { if (ListBelTischeRaeume != null && ListBelTischeRaeume.Count > 0) return ListBelTischeRaeume[0].RaumButton.Top; else return 0; }
        }
        // BtnBelTiLeft
        public int BtnBelTiLeft
        {
            get { if (ListBelTischeRaeume != null && ListBelTischeRaeume.Count > 0) return ListBelTischeRaeume[0].RaumButton.Left; else return 0; }
        }
        // BtnBelTiWidth
        public int BtnBelTiWidth
        {
            get { if (ListBelTischeRaeume != null && ListBelTischeRaeume.Count > 0) return ListBelTischeRaeume[0].RaumButton.Width; else return 0; }
        }
        // Menü-Status-Enums: einmal, in formTischplan.Enums.cs
        // Aktueller Menustatus
        private enumRaumMenuStatus RaumMenuStatus;
        private enumTischMenuStatus TischMenuStatus;
        private enumGrafikMenuStatus GrafikMenuStatus;

        // Rückgabe
        public bool bIsOpen;
        private enumReturnValue returnValue;
        /// <summary>
        /// Read by TischNr. Its custom format does not truncate, so a value of 10^14 or more gives
        /// more than 14 integer digits. For example, 123456789012345 becomes a 17-character string
        /// before the separator is removed.
        /// </summary>
        private double dblTischNr;
        private string sTischname;
        private string sOrdercardID;

        // Controls
        private System.Windows.Forms.Button btnAbmelden;
        private System.Windows.Forms.Button btnRaumMenu;
        private System.Windows.Forms.Button btnTischMenu;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Button btnVerschieben;
        private System.Windows.Forms.Button btn7;
        private System.Windows.Forms.Button btn8;
        private System.Windows.Forms.Button btn9;
        private System.Windows.Forms.Button btn4;
        private System.Windows.Forms.Button btn5;
        private System.Windows.Forms.Button btn0;
        private System.Windows.Forms.Button btn6;
        private System.Windows.Forms.Button btnC;
        private System.Windows.Forms.Button btn1;
        private System.Windows.Forms.Button btn3;
        private System.Windows.Forms.Button btn2;
        private System.Windows.Forms.Button btnOK;
        /// <summary>
        /// Table-number input next to the digit buttons and btnDecSep.
        /// </summary>
        private XTextBox.XTextBox xtbTischNr;
        private System.Windows.Forms.Button btnDecSep;
        private System.Windows.Forms.Panel panelBottom;
        private Infragistics.Win.Misc.UltraLabel ulblAndocken;
        private System.Windows.Forms.Label lblBedienerName;
        private System.Windows.Forms.Panel panelZiGaBelTi;
        private System.Windows.Forms.CheckBox cbNurEigeneTische;
        private System.Windows.Forms.Label lblZeit;
        private System.Windows.Forms.Timer timerZeit;
        private System.Windows.Forms.Button btnLetzteBon;
        private System.Windows.Forms.Button btnOrdercard;
        private System.Windows.Forms.Button btnName;
        private System.Windows.Forms.Button btnFunktionen;
        private System.Windows.Forms.Button btnKartei;
        private System.Windows.Forms.Button btnZimmer;
        private System.Windows.Forms.Button btnReKorr;
        private System.Windows.Forms.Button btnResSchnell;
        private System.Windows.Forms.Button btnResInfo;
        private System.Windows.Forms.Button btnReservierung;
        private System.Windows.Forms.Button btnTischZusammen;
        private System.Windows.Forms.Panel panelAndocken;
        private System.Windows.Forms.Button btnAndockenRU;
        private System.Windows.Forms.Button btnAndockenLO;
        private System.Windows.Forms.Button btnAndockenRO;
        private System.Windows.Forms.Button btnAndockenLU;
        private System.Windows.Forms.Button btnDrucken;
        private System.Windows.Forms.Button btnGrafikMenu;
        private System.Windows.Forms.DateTimePicker dtPickerRes;
        private System.Windows.Forms.Label lblBonsteuerung;
        private System.Windows.Forms.Button btnLock;
    }
}
