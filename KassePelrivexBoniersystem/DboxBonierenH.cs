/*
 * Holds the state and setup for a Windows Forms ordering screen of a cash register and decides how
 * it is allowed to close. The constructor that takes a device sizes the position list by screen
 * shape and settings and subscribes to keyboard hook and static timer events. It also positions
 * the form and reads its layout values from the shared _MKD.KasseDaten configuration. The static
 * bon timer events from clsVariablen switch the inactivity timer tmTg on or off, but only when a
 * timeout is configured. Closing goes ahead only when Tag is "ClosingOK" or isClosingOK is set,
 * and is cancelled otherwise. A permitted close restores the normal panel layout and stops
 * whichever chip reader the Chipleser code selects.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using PelrivexSteuerungGeräte;
using KassePelrivexBoniersystem.classes;
using System.Threading;
using MouseKeyboardLibrary;
using KassePelrivexGatWriter;
using PelrivexKasseInformACRQOT;
using PelrivexKasseDevice.PelrivexKasseElPayInterface;
using PelrivexKasseDevice.PelrivexKasseIzettleInterface;
using PelrivexKasseDevice.PelrivexKasseIzettleInterface.iZettlePayPoint;

 
using Sysbytes.ControlLibrary;
using ExtendedTextBox;

using KassePelrivexBoniersystem.Forms;

using System.Net.Sockets;
using KassePelrivexBoniersystem.Container;
using PelrivexKasseDevice.TseInterface.HFSCTseInterface;
using PelrivexKasseDevice.FiskalyInterface;

namespace KassePelrivexBoniersystem {
   #region [DboxBonierenH - Form]
   public partial class DboxBonierenH : System.Windows.Forms.Form
  {
    #region [Klassenvariablen]

    /// <summary>
    /// Only the constructor that takes a device sets this. The timer handlers, the closing handler
    /// and that constructor read configuration and chip reader objects through its KasseDaten.
    /// </summary>
    private PelrivexKasseDevice _MKD = null;

    #region [Buttonvariablen]

    private int lastIndex = 0;
    /// <summary>
    /// Button captions indexed by position; the embedded "\n" splits a caption over two lines. The
    /// array holds 36 entries, and "Bar" appears twice, at index 14 and index 35.
    /// </summary>
    private string[] ButtonText = new string[]{"Abmelden", "Ti:", "Kto:", "Retr:", "Lager:", "Beilage", "Karte", "ST", "Rabatt","?","Edit", "RE", "Korrektur",
                                                  "Splitten", "Bar", "Waren \n eingang", "ZW- \n RE","Wunschbon", "ZW-B", "Chip", "CC", "Sammeln", "BK", "PGM", "Bestellvorschlag",
                                                  "Schank \n differenzen","MWST:", "Prod. \n Info", "man. Kartennummer", "MB","Artikelstamm","Lock","Gang","Kartei", "ZOOM", "Bar"
                                                  };
    private int lastIndexSave = 0;
    private Button letzterSpartenButton;
    private Button letzterSpartenButtonBeil;
    private bool SpartenButtonBeilagePressed = false;
    private string aktSparte = string.Empty;
    private string aktKarte = string.Empty;
    private string vglaktKarte = string.Empty;
    private string aktHauptSparte = string.Empty;
    /// <summary>
    /// The price level is kept as a string, starting at "0", not as a number.
    /// </summary>
    private string aktPreisebene = "0";
    private System.Drawing.Color oldColor = Color.Black;
    private DboxPreisH showDboxPreisH = null;
    private DboxWaage showDboxWaage = null;
    private System.Drawing.Color arColor = Color.Empty;
    private long vglchipbenutzer = 0;
    
    #endregion
    #region [frmView]
    private Size SizeOfPanelBeilKarte = new Size();
    private Size SizeOfbtnKarte = new Size();
    private Size SizeOfbtnBeilagen = new Size();
    private Point LocationOfPanelBeilKarte = new Point();
    private Point LocationOfbtnBeilage = new Point();
    private Point LocationOfbtnKarte = new Point();
    private bool isSizeSaved = false;
    private bool rabattAktiv = false;
    /// <summary>
    /// 164 matches the Windows virtual key code for the left Alt key.
    /// </summary>
    private const int KeyValueAlt = 164;
    private Color KartenBackColor = Color.White;
    private Color KartenForeColor = Color.Black;
    private bool isEditSelected = false;
    private int iPosIndex = 0;
    public bool isRefreshSutisch = false;
    private string aktTiPos = string.Empty;
    #endregion
    private bool isLoading = false;
    private bool isChipButtonPressed = false;
    private double chipValue = 0;
    private string btnText = string.Empty;
    private string btnTag = string.Empty;
    private bool isChipButtonDisabledValueTooSmall = false;
    private bool isChipLocked = false;
    private bool isNullPressed = false;

    /// <summary>
    /// The device constructor replaces this initial hook instance before attaching the KeyDown and
    /// KeyUp handlers, so those handlers are on the replacement only.
    /// </summary>
    private MouseKeyboardLibrary.KeyboardHook keyboardhook = new MouseKeyboardLibrary.KeyboardHook();
   

    #region [ListviewVariabeln]

    private List<SBButton> _clickBuffer = new List<SBButton>();
    private bool ListScaled = false;
    private string _retr = string.Empty;
    private string aktKartename = string.Empty;
    private System.Drawing.Color vglButtonColor = System.Drawing.Color.Black;
    private TextBox extBoxAend = null;
    private bool isAenderungWasAktiv = false;
    private bool umschalt = false;
    private bool chipPres = false;
    private bool isFassungsTisch = false;
    public bool isWindowShown = false;
    private bool isArtikelStammEnabled = false;
    private bool isChipStatusSent = false;
    #endregion

    #region [Timer]
    private bool isProduktInfoAktiv = false;

    /// <summary>
    /// This reference time is reset to DateTime.Now each time the bon timer events enable or
    /// disable tmTg.
    /// </summary>
    private DateTime vglDateTime = DateTime.Now;
    private DateTime vglDateTimeFlags = DateTime.Now;
    private DateTime vglDateTimeTagDat = DateTime.Now;
    #endregion
    private double scaleFont = 1d;
    private double scaleY = 1d;
    private double scaleX = 1d;

    #endregion
   
    /// <summary>
    /// Delimiter character, a pipe.
    /// </summary>
    private string sDel = "|";

   
    public bool isBonierungAktiv = false;
    public bool isMBAktiv = false;
    private bool isPreiseRefreshAktiv = false;
    public bool isStornoAktiv = false;
    public bool isSammelnAktiv = false;

    public bool isChipPolling = false;
    public bool isChipTimerStopped = false;
    public bool lockReadChip = false;
    private bool isClosingOK = false;

    private bool FixeBeilagenAktiv = false;

    private int GrenzMengeFixeBeilagen = 0;
    private int vglMengeFixeBeilagen = 0;

    private Hashtable hashproSp = new Hashtable();
    private Hashtable hashproUSp = new Hashtable();

    private string beilproSparte = string.Empty;
    private string beilSubSparte = string.Empty;
    private System.Windows.Forms.ListView lstPositionen;
    private Panel pnView;
    private string arSparteDisp = string.Empty;
    private bool arNextSite = false;
    public bool isUpDown = false;
    private bool tiFassung = false;
    private bool showZoomButton = false;

    private bool bPgm = false;
    private bool bPgmSparteClick = false;
    private SBButton btnStorePGMArtikel = null;
    private Panel pnSparten;
    private Panel pnArtikel;
    private Panel pnAnzeige;
    private bool isFixeBeilagen = false;
    private System.Windows.Forms.Label lblRetr;
    private System.Windows.Forms.Label lblTischnummer;
    private System.Windows.Forms.Button btnRetr;
    private System.Windows.Forms.Button btnTi;
    private System.Windows.Forms.Button btnAbmelden;
    private Hashtable hashTiPos = null;
    
    private Panel pnBeilKarte;
    private Button btnKarte;
    private Button btnBeilagen;
    private System.Windows.Forms.ColumnHeader columnHeader1;
    private System.Windows.Forms.ColumnHeader columnHeader2;
    private System.Windows.Forms.ColumnHeader columnHeader3;
    private System.Windows.Forms.ColumnHeader columnHeader4;
    private System.Windows.Forms.ColumnHeader columnHeader5;
    private System.Windows.Forms.ColumnHeader columnHeader6;
    private System.Windows.Forms.ColumnHeader columnHeader7;
    private System.Windows.Forms.ColumnHeader columnHeader8;
    private System.Windows.Forms.ColumnHeader columnHeader9;
    private Label lblTagesdatum;
    private Label lblEingabeOK;
    private System.Windows.Forms.Timer tmTg;
    private Panel pnEdit;
    private Button button4;
    private Button button3;
    private Button button2;
    private Button btnBackSpace;
    private Button btnSpace;
    private Button btnUmschalt;
    private Button btnM;
    private Button btnN;
    private Button btnB;
    private Button btnV;
    private Button btnC;
    private Button btnX;
    private Button btnY;
    private Button btnP;
    private Button btnO;
    private Button btnI;
    private Button btnU;
    private Button btnZ;
    private Button btnT;
    private Button btnR;
    private Button btnE;
    private Button btnW;
    private Button btnQ;
    private Button btnL;
    private Button btnK;
    private Button btnJ;
    private Button btnH;
    private Button btnG;
    private Button btnF;
    private Button btnD;
    private Button btnS;
    private Button btnA;
    private System.Windows.Forms.Label label1;
    private Button btnEditPlusMinus;
    private Button button5;
    private Button button6;
    private Button button7;
    private Button button8;
    private Button button9;
    private Button button10;
    private Button button11;
    private Button button12;
    private Button button13;
    private Button button14;
    private ExtTextBox txtEditBez;
    private System.Windows.Forms.Label label4;
    private ExtTextBox txtEditPreis;
    private System.Windows.Forms.Label lblEditPreis;
    private ExtTextBox txtEditMenge;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.ListView lstMBDisp;
    private System.Windows.Forms.ColumnHeader Menge;
    private System.Windows.Forms.ColumnHeader Bez;
    private System.Windows.Forms.Panel pnMBDisp;
    private ExtTextBox txtEditRetr;
    private Button btnEditOK;
    private Button btnEditAbbrechen;
    private Button btnEditRetrLoeschen;
    private Button btnEditSplitten;
    private Button btnEditZimmer;
    private Button btnEditClear;
    private System.Windows.Forms.Label label5;
    private System.Windows.Forms.ComboBox cboEditPreis;
    private Button button16;
    private Button button19;
    private Button button18;
    private Button btnEditKomma;
    private Label lblEditRest;
    private Label lblRest;
    private Button btnSchließen;
    private System.Windows.Forms.Timer tgChipleser;
    private SBButton btnMBOk;
    private SBButton btnMBCancel;
    private System.Windows.Forms.Timer tmClickBuffer;
    private Klik.Windows.Forms.SizeLib.v3.SLResizer slResizer1;
    private System.Windows.Forms.Label label3;
    private System.Windows.Forms.ComboBox cboEditBonsort;
    private string _AddArnr = string.Empty;
    private Button btnPGMBack;
    private Button btnArtikelstamm;
    private Button btnAddArtikel;
    private Panel pnAddArtikel;
    private Button btnClose;
    private TextBox txtSelectArbez;
    private System.Windows.Forms.Label label6;
    private System.Windows.Forms.Label label7;
    private TextBox txtSelectKarte;
    private DataGridView dvArtikel;
    private Panel panel1;
    private Button btnArsemi;
    private Button btnArue;
    private Button btnArae;
    private Button btnArkom;
    private Button btnArm;
    private Button btnArn;
    private Button btnArb;
    private Button btnArv;
    private Button btnArc;
    private Button btnArx;
    private Button btnAry;
    private Button btnAroe;
    private Button btnArl;
    private Button btnArk;
    private Button btnArj;
    private Button btnArh;
    private Button btnArg;
    private Button btnArf;
    private Button btnArd;
    private Button btnArs;
    private Button btnAra;
    private Button btnArp;
    private Button btnAro;
    private Button btnAri;
    private Button btnAru;
    private Button btnArz;
    private Button btnArt;
    private Button btnArr;
    private Button btnAre;
    private Button btnArw;
    private Button btnArq;
    private Button btnArClear;
    private Panel pnArSelect2;
    private Button button1;
    private Button btnDelArtikel;
    private bool _delArtikel = false;
    private TextBox txtArSelect = null;
    private ColumnHeader columnHeader10;
    private Hashtable _dicGaenge = null;
    private Button btnAnzg;
    private Panel pnFunktionen;
    private Button btnMalX;
    private Button btnGang;
    private Label lblPreisEbene;
    private Button btnTi2;
    private Label lblGastname2;
    private Label lblGastKurz2;
    private Button btnAltTab;
    private Button btnMBDisp;
    private Label lblChip;
    private Button btnZwReSB;
    private Button btnPlusMinus;
    private Label lblBediener;
    private Label lblGastname;
    private Label lblGastKurz;
    private Button btnKomma;
    private Button btnMwst;
    private Button btnAr;
    private Button btnRabatt;
    private Button btnBestellvorschlag;
    private Button btnManChip;
    private Button btnPGM;
    private Button btnZwBonSB;
    private Button btnBK;
    private Button btnCC;
    private Button btnSto;
    private Button btnProduktInfo;
    private Button btnCancel;
    private Button btn0;
    private Button btn8;
    private Button btn6;
    private Button btn5;
    private Button btn9;
    private Button btn1;
    private Button btn7;
    private Button btn2;
    private Button btn4;
    private Button btn3;
    private Button btnSammeln;
    private Button btnZwBon;
    private Button btnWB;
    private Button btnSplt;
    private Button btnRE;
    private PictureBox picPos;
    private PictureBox picPos2;
    private Button btnBarNormal;
    private PictureBox picWB;
    private Button btnFunktionen;
    private Label label8;
    private Button button15;
    private Button button17;
    private Label label9;
    private Button button20;
    private Label label10;
    private Button button21;
    private Button button22;
    private Button button23;
    private Label label12;
    private Button button24;
    private Button button25;
    private Button btnRechnung2;
    private Panel pnInfo;
    private TextBox txtEingabe;
    private Label lblSuTisch2;
    private Button btnZoom;
    private Button btnUp;
    private Label label13;
    private Button btnDown;
    private Label lblSuTisch;
    private Button btnEdit;
    private Panel panel2;
    private Button btnz0;
    private Button btnz9;
    private Button btnz8;
    private Button btnz7;
    private Button btnz6;
    private Button btnz5;
    private Button button27;
    private Button button26;
    private Button btnz2;
    private Button btnz1;
    private Button button31;
    private System.ComponentModel.IContainer components = null;

    private bool NotRefreshPreis = false;
    private string vglSutisch = string.Empty;
    private int vglChipChecking = 0;
    /// <summary>
    /// These defaults are overwritten in the device constructor with btnZwBon's size and location
    /// as set by the designer code.
    /// </summary>
    private Size vglBtnZwBonSize = new Size(106, 43);
    private Point vglBtnZwBonPoint = new Point(2, 129);

    private bool eingabeMenge = true;
    private bool isAddArtikelAktiv = false;

   
    private Button letzterUntergruppenButton = null;
    private Button FixeBeilagenSpartenButton = null;
    private bool isChipAktiv = false;

    private bool BonierteZeilenGroßegestellt = false;
    /// <summary>
    /// The device constructor fills this with the widths of the first seven position list columns,
    /// indexes 0 to 6, in column order.
    /// </summary>
    private List<int> listPositionenWidth = new List<int>();

    /// <summary>
    /// This is 9 or 11 depending on the screen aspect ratio. It keeps that value even when
    /// FontSizeListView or BonierzeilenGroß later give the list a different font size.
    /// </summary>
    private int OriginalPositionenFontsize = 9;
    private frmInformACR _frmInform = null;
    private string displayChipname = string.Empty;
    #region [Eigenschaften]
    #region [DboxBonierenH]
    /// <summary>
    /// Builds the form without a device, selects the "REST" card and displays its sections; _MKD
    /// stays null on this path.
    /// </summary>
    public DboxBonierenH()
    {
      InitializeComponent();
      aktKarte = "REST";
      DisplaySparten(aktKarte, false);
    }

    public DboxBonierenH(PelrivexKasseDevice mkd)
    {
      // At 120 dpi automatic form scaling is turned off before the designer code creates the
      // controls.
      if (clsVariablen.is120dpi) this.AutoScaleMode = AutoScaleMode.None;

      _MKD = mkd;
      this.InitializeComponent();


      Screen PrimaryScreen = Screen.PrimaryScreen;

      // Screengröße setzen um 4:3 Bildschirme erkennen zu können
      int screenwidth = PrimaryScreen.Bounds.Width;
      int screenheight = PrimaryScreen.Bounds.Height;

      if (clsVariablen.UseAltTab) btnAltTab.Visible = true;
      else btnAltTab.Visible = false;

      // For example, 1920x1080 gives 1.78, so the font is 9. A screen of 1024x768 gives 1.33, so
      // the font is 11 unless IsWin7Version is true, which forces 9.
      double dResolution = (double)screenwidth / (double)screenheight;

      if (dResolution >= 1.5 || clsVariablen.IsWin7Version())
      {
        lstPositionen.Font = new System.Drawing.Font("Sans Serif", 9, System.Drawing.FontStyle.Regular);
        OriginalPositionenFontsize = 9;
      }
      else
      {
        lstPositionen.Font = new System.Drawing.Font("Sans Serif", 11, System.Drawing.FontStyle.Regular);
        OriginalPositionenFontsize = 11;
      }

      lstPositionen.Scrollable = clsVariablen.ScrollableListView;
      
      // Font precedence is as follows: a positive FontSizeListView wins. Otherwise
      // BonierzeilenGroß sets 15. Otherwise the aspect-based 9 or 11 remains.
      if (clsVariablen.FontSizeListView > 0)
      {
        lstPositionen.Font = new System.Drawing.Font("Sans Serif", clsVariablen.FontSizeListView, System.Drawing.FontStyle.Regular);
      }
      else
      {
        if (_MKD.KasseDaten.BonierzeilenGroß)
        {
          lstPositionen.Font = new System.Drawing.Font("Sans Serif", 15, System.Drawing.FontStyle.Regular);
        }
      }

      // The list is initialised at declaration, so this branch always runs. It requires
      // lstPositionen to have at least seven columns, otherwise the indexer throws.
      if (listPositionenWidth != null)
      {
        listPositionenWidth.Clear();
        listPositionenWidth.Add(lstPositionen.Columns[0].Width);
        listPositionenWidth.Add(lstPositionen.Columns[1].Width);
        listPositionenWidth.Add(lstPositionen.Columns[2].Width);
        listPositionenWidth.Add(lstPositionen.Columns[3].Width);
        listPositionenWidth.Add(lstPositionen.Columns[4].Width);
        listPositionenWidth.Add(lstPositionen.Columns[5].Width);
        listPositionenWidth.Add(lstPositionen.Columns[6].Width);

      }
      // Subscribed after the widths are recorded, so the recorded values are the widths present at
      // construction.
      lstPositionen.ColumnWidthChanging += new ColumnWidthChangingEventHandler(lstPositionen_ColumnWidthChanging);
      
      // These are static events on clsVariablen, so this form instance stays subscribed to them
      // independently of being shown.
      clsVariablen.BonTimerDisableEvent += new BonTimerEventDelegate(clsVariablen_BonTimerDisableEvent);
      clsVariablen.BonTimerEnableEvent += new BonTimerEventDelegate(clsVariablen_BonTimerEnableEvent);

      // The edit panel gets a fixed pixel position and size, 1020 by 355 at y 413, whatever the
      // screen size.
      pnEdit.Location = new Point(0, 413);
      pnEdit.Size = new Size(1020, 355);




      // Registers this form with the shared configuration object as the form to bring to front.
      _MKD.KasseDaten.FormBringToFront = this;

      this.BackColor = clsVariablen.FormBackColor;
      pnFunktionen.BackColor = clsVariablen.FormBackColor; 

      System.Drawing.Color SPcolor = System.Drawing.Color.Cyan;
      // With UseHardColor the side-dish button is Cyan, otherwise the softer PaleTurquoise.
      if (!_MKD.KasseDaten.UseHardColor) SPcolor = System.Drawing.Color.PaleTurquoise;
      btnBeilagen.BackColor = SPcolor;

      hashTiPos = new Hashtable();
      // The form's screen position comes from the configured Xpos and Ypos.
      this.Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);
      btnSto.Text = "Storno" + Environment.NewLine + "(F6)";

      // Replaces the hook created by the field initializer; the handlers below attach to this
      // instance.
      keyboardhook = new MouseKeyboardLibrary.KeyboardHook();

      keyboardhook.KeyDown += new KeyEventHandler(keyboardhook_KeyDown);
      keyboardhook.KeyUp += new KeyEventHandler(keyboardhook_KeyUp);
      // Under the Swiss setting the decimal key shows "." instead of ",".
      if (clsVariablen.schweiz) btnKomma.Text = ".";
      clsVariablen.forceRefreshBonierungen = false;

      #region [Position von form1]
      // Stores the screen position of the article panel's top left corner. For example, Xpos 0
      // with pnArtikel at X 300 gives XposForm1 300.
      _MKD.KasseDaten.XposForm1 = _MKD.KasseDaten.Xpos + pnArtikel.Location.X;
      _MKD.KasseDaten.YposForm1 = _MKD.KasseDaten.Ypos + pnArtikel.Location.Y;
      #endregion
      // Captures the designer size and location of btnZwBon, replacing the hard-coded field
      // defaults.
      vglBtnZwBonSize = btnZwBon.Size;
      vglBtnZwBonPoint = btnZwBon.Location;
      // When amounts are shown, the sixth column header reads "Betrag".
      if (clsVariablen.ShowBetragBoniersystem) columnHeader6.Text = "Betrag";

      // GetColors is called twice with the same number, once for the back colour and once for the
      // fore colour of the card buttons.
      KartenBackColor = GetColors(clsVariablen.ColorNumberKarten).BackColor;
      KartenForeColor = GetColors(clsVariablen.ColorNumberKarten).ForeColor;
    }

    /// <summary>
    /// Turns tmTg back on and resets vglDateTime, but only if a timeout applies. A timeout applies
    /// when leaving the table after x minutes is configured, or when manual login after x minutes
    /// is configured and the lock is inactive or deactivated. Example: Tischnachxminutenverlassen
    /// 0, Manuellanmeldennachxminutenverlassen 5 and SchlossAktiviert true without
    /// SchlossDeactivated make the condition false, so the timer is left as it is.
    /// </summary>
    void clsVariablen_BonTimerEnableEvent()
    {
      if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 || (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated )))
      {
        tmTg.Enabled = true;
        vglDateTime = DateTime.Now;
      }
    }

    /// <summary>
    /// Uses the same condition as the enable handler, so tmTg is only touched when one of the
    /// timeouts applies. This handler also resets the reference time vglDateTime.
    /// </summary>
    void clsVariablen_BonTimerDisableEvent()
    {
      if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 || (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated)))
      {
        tmTg.Enabled = false;
        vglDateTime = DateTime.Now;
      }
    }
    #endregion
    #endregion

    /// <summary>
    /// Closing is permitted only when Tag holds "ClosingOK" or isClosingOK is true. Tag.ToString()
    /// is called first, so Tag must not be null when the form closes. Both markers are cleared on
    /// either branch, so every later close must set one of them again.
    /// </summary>
    private void DboxBonieren_FormClosing(object sender, FormClosingEventArgs e)
    {
      if (this.Tag.ToString() == @"ClosingOK" || isClosingOK)
      {
        clsVariablen.IsPgmModus = false;
        isNullPressed = false;
        this.Tag = string.Empty;
        isClosingOK = false;

        // When a background mask exists, its start mask is shown again once this form closes.
        if (clsVariablen.Hintergrundmaske != null) clsVariablen.Hintergrundmaske.ShowStartMaske();
        // With tiFassung set, the shared section button reference is cleared.
        if (tiFassung) clsVariablen.BonierSparteButton = null;
        // A visible btnPGMBack marks the program mode layout. The normal panels and list are shown
        // again and the article maintenance controls are hidden. Add and delete mode are reset,
        // and the delete button gets its LightGreen colour back.
        if (btnPGMBack.Visible)
        {
          pnAnzeige.Visible = true;
          pnInfo.Visible = true;
          pnFunktionen.Visible = true;
          lstPositionen.Visible = true;
          btnKarte.Visible = true;
          btnPGMBack.Visible = false;
          btnAddArtikel.Visible = false;
          btnDelArtikel.Visible = false;
          btnArtikelstamm.Visible = false;
          pnAddArtikel.Visible = false;
          isAddArtikelAktiv = false;
          _delArtikel = false;
          btnDelArtikel.BackColor = System.Drawing.Color.LightGreen;
        }
        isWindowShown = false;
        // With a non-null article panel cache, pnArtikel is swapped for the cached "PNNULL" panel,
        // but only if the cache has entries; an empty cache leaves pnArtikel unchanged. Without a
        // cache, the current panel's controls are removed instead.
        if (clsVariablen.hashArtikelPanel != null)
        {
          if (clsVariablen.hashArtikelPanel.Count > 0)
          {
            pnArtikel = (Panel)clsVariablen.hashArtikelPanel["PNNULL"];
          }
        } else
        {
          pnArtikel.Controls.Clear();
          if (pnArtikel.Controls.Count > 0) pnArtikel.Controls.Clear();
        }

       // Chipleser schließen
       if (_MKD.KasseDaten.ChipPolling)

       {
        // The trimmed reader code selects the device to stop: C, P, S, B or F. Any other code,
        // including an empty one, stops nothing.
        switch (_MKD.KasseDaten.Chipleser.Trim())
        {
          case "C":
            if (clsVariablen.Ordercard != null) clsVariablen.Ordercard.CloseReader();
            break;

          case "P":
            //Pepper     
            if (clsVariablen.NfcReader != null) clsVariablen.NfcReader.CloseReader();
            break;

          case "S":
            //Sipass
            if (clsVariablen.m_ChipSipass != null) clsVariablen.m_ChipSipass.StopPolling();
            break;

          case "B":
            //Beeper
            if (clsVariablen.m_gatadvanced != null)
            {
             
              // For the "B" reader, InitDevicesAgain is set before the reader stops and its card
              // events are detached. Removing a newly created delegate works because delegates
              // compare equal by target and method.
              clsVariablen.InitDevicesAgain = true;
              clsVariablen.m_gatadvanced.StopReader();

              clsVariablen.m_gatadvanced.CardInReader -= new KassePelrivexChipGATAdvancedHandler(m_gatadvanced_CardInReader);
              clsVariablen.m_gatadvanced.CardNotInReader -= new KassePelrivexChipGATAdvancedHandler(m_gatadvanced_CardNotInReader);
            }
            break;

          case "F":
            //Pepper IFKaufmann
            if (clsVariablen.informACR89QOT != null)
            {
              // For the "F" reader, all four event handlers are detached after StoppReader, so
              // this form no longer receives card, no-card, error or transaction callbacks.
              clsVariablen.informACR89QOT.StoppReader();
              clsVariablen.informACR89QOT.InformACRCardAvailableEvent -= new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRCardAvailableEvent);
              clsVariablen.informACR89QOT.InformACRNoCardEvent -= new EventHandler(informACR89QOT_InformACRNoCardEvent);
              clsVariablen.informACR89QOT.InformACRCardError -= new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRCardError);
              clsVariablen.informACR89QOT.InformACRNTransactionResult -= new cInformARC89QOT.KassePelrivexInformACRHandler(informACR89QOT_InformACRNTransactionResult);
            }
            break;
          default:
            break;
        }
       }
       
      }
      else
      {
        // Closing was not permitted, so it is cancelled and both markers are cleared.
        this.Tag = string.Empty;
        e.Cancel = true;
        isClosingOK = false;
      }

      
    }

  }
  #endregion
}
