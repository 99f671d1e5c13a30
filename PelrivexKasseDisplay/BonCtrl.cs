/*
 * Shows one order slip as a tile: a header with table, slip number, time and waiter, and a list of
 * the slip's lines, each coloured by status, side-dish flag, storno flag and waiting time. A tile
 * is built either by the slip constructor, which also takes the data-access objects, or by the
 * reservation constructor, which takes a reservation instead. Both read colours, the wait
 * threshold and the font from the settings object, and SetItemToList needs that object later.
 * SetItemToList adds further lines, stores each line's data in the item's Tag, and grows the tile
 * once when the list needs a vertical scrollbar. The buttons collect the Tag data of all listed
 * lines and raise events for the owner, or open dialogs that use the stored reservation or
 * data-access objects.
 */
using System.Collections.Generic;
using System;
using System.Linq.Expressions;
using Reservierung;
using System.Windows.Forms;
using System.Drawing;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using Pervasive.Data.SqlClient;
using System.Xml.Serialization;

namespace Pelrivex.Kasse.Display
{
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Pelrivex.Kasse.Display.Forms;

    using Infragistics.Win.Misc;
    /// <summary>
    /// Summary description for BonCtrl.
    /// </summary>
    public class BonCtrl : System.Windows.Forms.UserControl
    {
        private System.Windows.Forms.Label lblArbez;
        private System.Windows.Forms.Label lblBon;
        private System.Windows.Forms.Label lblZeit;
        private System.Windows.Forms.Button btnSetBonStatus;
        private System.Windows.Forms.ListView lstVBon;
        private System.Windows.Forms.Button btnDeletebon;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private Infragistics.Win.Misc.UltraButton btnTischAnz;
        private System.Windows.Forms.Button btnResData;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.Label lblKellner;
        private Infragistics.Win.Misc.UltraButton ultraButton1;
        private Infragistics.Win.Misc.UltraButton ultraButton2;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Backing field for IsHeightChanged. SetItemToList sets it to true when it doubles the
        /// tile height.
        /// </summary>
        bool isHeightChanged = false;
        /// <summary>
        /// Holds every line handed to this tile. It is created on demand by the slip constructor or
        /// by SetItemToList. A tile built by the reservation constructor leaves it null until
        /// SetItemToList runs.
        /// </summary>
        List<BonDisplayData> bonList;
        /// <summary>
        /// Display settings: colours, wait threshold in minutes and font. Either constructor sets
        /// them. SetItemToList and the list click handler read them without a null check.
        /// </summary>
        private BonDisplayEinst _einstDisp = null;
        /// <summary>
        /// Set only by the reservation constructor. btnResData_Click passes it to the reservation
        /// dialog.
        /// </summary>
        private ReservationData _rData = null;
        /// <summary>
        /// Set only by the slip constructor. The Nachricht and BonNr buttons return early while it
        /// is null.
        /// </summary>
        private GetDisplayBonsPvsw   _getbons=null;
        private InsertUpdateDisplayBonsPvsw _insertBons = null;
        /// <summary>
        /// Records panel1's height at the moment the tile height is doubled.
        /// </summary>
        int panelHeigt = 0;
        #region Eigenschaften
        /// <summary>
        /// A caller can set this back to false so that the next scrollbar check may double the
        /// height again.
        /// </summary>
        public bool IsHeightChanged
        {
            get
            {
                return isHeightChanged;
            }
            set
            {
                isHeightChanged = value;
            }
        }
        /// <summary>
        /// Numeric table number from data.Tisch, set by both constructors. The BonNr dialog
        /// receives it.
        /// </summary>
        int _tischnummer=0;
        public int Tischnummer
        {
            get
            {
                return _tischnummer;
            }
            set
            {
                _tischnummer = value;
            }
        }
        decimal _bonnummer=0;
        /// <summary>
        /// Read-only from outside. It is 0 until the slip constructor sets it.
        /// </summary>
        public decimal Bonnummer
        {
            get
            {
                return _bonnummer;
            }
        }
        #endregion

        #region Initialisierungen
        internal BonCtrl()
        {
            InitializeComponent();
        }
        internal event KasseDisplayEventHandler KasseDisplayBonEvent;
		
        /// <summary>
        /// Raised when a list line is clicked, with the line's data and its ListViewItem.
        /// </summary>
        internal event KasseDisplayEventHandler KasseDispDoubleClick;
        /// <summary>
        /// Raised by the delete button with the data of all listed lines.
        /// </summary>
        internal event KasseDisplayEventHandler KasseDispDeleteGesBon;
        /// <summary>
        /// Raised by the Fertig button with the data of all listed lines.
        /// </summary>
        internal event KasseDisplayEventHandler KasseDisplayBonsReady;
        /// <summary>
        /// The setter replaces the whole list. lstVBon is left unchanged, so the shown rows and
        /// this list can differ.
        /// </summary>
        internal List<BonDisplayData> BonList
        {
            get
            {
                return bonList;
            }
            set
            {
                bonList = value;
            }

        }
        /// <summary>
        /// Appends the text with a leading space, so repeated calls keep adding to the label.
        /// </summary>
        internal void SetNewText(string text)
        {
            lblArbez.Text = lblArbez.Text + " " + text;
        }
        #region Scrollbar
        /// <summary>
        /// Maps the two style bits to the ScrollBars enum. For example, only WS_VSCROLL set gives
        /// Vertical, and both set gives Both.
        /// </summary>
        protected static ScrollBars GetVisibleScrollbars(Control ctl)
        {
            // Reads the scrollbar bits straight from the window style. Touching Handle creates the
            // window handle if it does not exist yet.
            int wndStyle = Win32.GetWindowLong(ctl.Handle, Win32.GWL_STYLE);
            bool hsVisible = (wndStyle & Win32.WS_HSCROLL) != 0;
            bool vsVisible = (wndStyle & Win32.WS_VSCROLL) != 0;

            if (hsVisible)
                return vsVisible ? ScrollBars.Both : ScrollBars.Horizontal;
            else
                return vsVisible ? ScrollBars.Vertical : ScrollBars.None;
        }
        #endregion
        /// <summary>
        /// Adds one line to bonList and as one coloured row to lstVBon. If any step throws, for
        /// example because the settings were never set, the catch block adds a plain row instead.
        /// </summary>
        internal void SetItemToList(BonDisplayData data)
        {
            try
            {
                if (bonList == null)
                    bonList = new List<BonDisplayData>();
                bonList.Add(data);
                // Gray on black stays only when no rule below matches, for example a status other
                // than O, F or S with no side-dish flag.
                Color backC = Color.Gray;
                Color foreC = Color.Black;
                if (data.Status == "O")
                {
                    foreC = _einstDisp.COffenV;
                    backC = _einstDisp.COffenH;


                }
                if (data.Status == "F")
                {
                    foreC = _einstDisp.CFertigV;
                    backC = _einstDisp.CFertigH;
                }
                // For status O or F this re-applies the same colours. For any other status a
                // side-dish line gets the open colours instead of gray.
                if (data.Beilage == "J")
                {
                    if (data.Status == "F")
                    {
                        foreC = _einstDisp.CFertigV;
                        backC = _einstDisp.CFertigH;
                    }
                    else
                    {
                        foreC = _einstDisp.COffenV;
                        backC = _einstDisp.COffenH;
                    }
                }
                // The checks run in order and each one overrides the earlier ones. The storno
                // colours win over open, finished and side dish, and only the wait check below can
                // still replace them.
                if (data.Status == "S" || data.Storno)
                {
                    backC = _einstDisp.CStornoH;
                    foreC = _einstDisp.CStornoV;
                }
                // Waiting time is counted in whole minutes, rounded to nearest, and must exceed
                // TTimeWait strictly. With TTimeWait = 15, a slip 15.4 minutes old gives 15 and
                // keeps its colour, while 15.6 minutes gives 16 and switches.
                TimeSpan ts = DateTime.Now - data.DatumVon;
                // Convert.ToInt32 rounds exact halves to the even number, so 15.5 minutes gives 16
                // and 14.5 gives 14. A DatumVon in the future gives a negative value and never
                // counts as overdue.
                int sectime = Convert.ToInt32(ts.TotalMinutes);
                // Overdue slips get the wait colours unless they are finished, which keep the
                // finished colours. The data.Storno flag skips this override entirely, so a slip
                // flagged that way keeps the storno colours however long it waits.
                if (sectime > _einstDisp.TTimeWait)
                {

                    if (!data.Storno)
                    {
                        if (data.Status == "F")
                        {
                            foreC = _einstDisp.CFertigV;
                            backC = _einstDisp.CFertigH;
                        }
                        else
                        {
                            backC = _einstDisp.CWaitH;
                            foreC = _einstDisp.CWaitV;
                        }
                    }
                }
                ListViewItem lvw;

                // A quantity of zero leaves the first column empty. A negative quantity is
                // right-aligned to 3 characters, for example -2 shows as " -2".
                if (data.Menge == 0)
                {

                    // Rows with quantity zero, negative quantity or a single side dish get only
                    // two columns and no time subitem.
                    lvw = new ListViewItem(string.Empty);
                    lvw.SubItems.Add(data.ArBez.PadRight(20));
                }
                else
                 if (data.Menge < 0)
                {
                    lvw = new ListViewItem(data.Menge.ToString().PadLeft(3, ' '));
                    lvw.SubItems.Add(data.ArBez.PadRight(20));
                }
                else
                {
                    // A side dish with quantity 1 shows no quantity and no time.
                    if (data.Beilage == "J" && data.Menge == 1)
                    {
                        lvw = new ListViewItem(string.Empty);
                        lvw.SubItems.Add(data.ArBez.PadRight(20));
                    }
                    else
                    {
                        // When Menge2 is set, the remaining amount comes first and the ordered
                        // amount follows in brackets, for example "1 (3)". Otherwise the quantity
                        // is shown as "3x".
                        if (data.Menge2 != 0)
                        {
                            lvw = new ListViewItem(data.GetRestMenge().ToString() + " (" + data.Menge.ToString() + ")");
                        }
                        else
                            lvw = new ListViewItem(data.Menge.ToString() + "x");
                        lvw.SubItems.Add(data.ArBez.PadRight(20));
                        // The time goes into the third column, which the designer makes 1 pixel
                        // wide.
                        lvw.SubItems.Add(data.DatumVon.ToShortTimeString());
                    }
                }
                lvw.BackColor = backC;
                lvw.ForeColor = foreC;
                // Every list item carries its BonDisplayData in Tag. The button handlers cast Tag
                // back without checking it.
                lvw.Tag = data;
                // Adding the row can make the list show a scrollbar, so the height check below
                // must come after this call.
                lstVBon.Items.Add(lvw);
                // The tile grows only once. The first time a vertical scrollbar shows up, the
                // height is doubled and isHeightChanged blocks any further growth until a caller
                // resets IsHeightChanged.
                if (!isHeightChanged)
                {
                    
                    // A horizontal scrollbar alone does not count. With the designer size of 427
                    // pixels, the first growth makes the tile 854 pixels high.
                    if (BonCtrl.GetVisibleScrollbars(lstVBon) == ScrollBars.Vertical || BonCtrl.GetVisibleScrollbars(lstVBon) == ScrollBars.Both)
                    {
                        panelHeigt = panel1.Height;
                        this.isHeightChanged = true;
                        // tableLayoutPanel1 fills the control, so the extra height goes to the
                        // list row below the fixed header panel.
                        this.Height = this.Height * 2;
                       
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception message is kept only in this local. The fallback row has just the
                // first column and default colours. It still carries the data in Tag, so the
                // Fertig and delete buttons include it.
                string s=ex.Message;
                ListViewItem lvw = new ListViewItem("Ein fehler ist aufgetreten bei " + data.Arnr +" " + data.BonNr.ToString());
                lvw.Tag = data;
                lstVBon.Items.Add(lvw);

            }
        }
        /// <summary>
        /// Slip constructor. It stores the data-access objects, colours the whole tile background
        /// from the first line, and fills the header labels. Only Status S selects the storno
        /// colours here, and the Storno flag that SetItemToList also checks is not read.
        /// </summary>
        internal BonCtrl(BonDisplayData data, BonDisplayEinst einstDisp, 
            GetDisplayBonsPvsw getbons,
            InsertUpdateDisplayBonsPvsw insertBon)
            : this()
        {
            this._getbons = getbons;
            this._insertBons = insertBon;
            // The first slip line is stored in bonList only and is not added to lstVBon here. The
            // Fertig and delete handlers collect their data from lstVBon, so they only see lines
            // added through SetItemToList.
            if (bonList == null)
                bonList = new List<BonDisplayData>();
            bonList.Add(data);
            // The settings must be stored before any later SetItemToList call, because that method
            // reads them for every row.
            _einstDisp = einstDisp;
            Color backC =Color.Gray;
            Color foreC = Color.Black;
            if (data.Status == "O")
            {
                foreC = einstDisp.COffenV;
                backC = einstDisp.COffenH;
            }
            if (data.Status == "F")
            {
                foreC = einstDisp.CFertigV;
                backC = einstDisp.CFertigH;
            }
            if (data.Beilage == "J")
            {
                if (data.Status == "F")
                {
                    foreC = einstDisp.CFertigV;
                    backC = einstDisp.CFertigH;
                }
                else
                {
                    foreC = einstDisp.COffenV;
                    backC = einstDisp.COffenH;
                }
            }
            if (data.Status == "S")
            {
                backC = einstDisp.CStornoH;
                foreC = einstDisp.CStornoV;
            }
            TimeSpan ts = DateTime.Now - data.DatumVon;
            int sectime = Convert.ToInt32(ts.TotalMinutes);
            // The wait check runs last here as well. In this constructor it has no Storno
            // exception, so any slip that is not finished gets the wait colours once it is
            // overdue.
            if (sectime > einstDisp.TTimeWait)
            {
                if (data.Status == "F")
                {
                    foreC = einstDisp.CFertigV;
                    backC = einstDisp.CFertigH;
                }
                else
                {
                    backC = einstDisp.CWaitH;
                    foreC = einstDisp.CWaitV;
                }
            }
            // ToShortTimeString formats with the current culture, so the time format follows the
            // machine's regional settings.
            lblZeit.Text = "Zeit: " + data.DatumVon.ToShortTimeString();
            lblBon.Text = "Bon: " + data.BonNr.ToString();
            lblKellner.Text = "Ke: " + data.KellnerBez;
            // The label shows the table as text from sTisch, while Tischnummer keeps the numeric
            // Tisch.
            btnTischAnz.Text = "Tisch: " + data.sTisch;
            this._tischnummer = data.Tisch;
            // This is the only place _bonnummer is set. A tile built through the reservation
            // constructor reports Bonnummer as 0.
            this._bonnummer = data.BonNr;
            // The settings font replaces each designer font, so the different designer sizes and
            // bold styles no longer apply.
            lblArbez.Font = einstDisp.DispFont;
            lblZeit.Font = einstDisp.DispFont;
            lblBon.Font = einstDisp.DispFont;
            lblKellner.Font = einstDisp.DispFont;
            lstVBon.Font = einstDisp.DispFont;
            btnTischAnz.Font = einstDisp.DispFont;
            // Only the background of the tile itself is coloured here. Rows added later get their
            // own colours from SetItemToList.
            this.BackColor = backC;
            // Slip tiles never show the reservation button. Only the reservation constructor can
            // make it visible.
            btnResData.Visible = false;
            

        }
        /// <summary>
        /// Reservation constructor. It colours the tile with the same rules as the slip constructor
        /// and fills time, slip and table. It leaves lblKellner at its designer text "Kellner" and
        /// does not apply the settings font to that label.
        /// </summary>
        internal BonCtrl(BonDisplayData data, BonDisplayEinst einstDisp,
            ReservationData rdata)
            : this()
        {
            // This constructor never sets bonList, _getbons or _insertBons, so the Nachricht
            // and BonNr buttons do nothing here.
            _einstDisp = einstDisp;
            this._rData = rdata;
            Color backC = Color.Gray;
            Color foreC = Color.Black;
            if (data.Status == "O")
            {
                foreC = einstDisp.COffenV;
                backC = einstDisp.COffenH;
            }
            if (data.Status == "F")
            {
                foreC = einstDisp.CFertigV;
                backC = einstDisp.CFertigH;
            }
            if (data.Beilage == "J")
            {
                if (data.Status == "F")
                {
                    foreC = einstDisp.CFertigV;
                    backC = einstDisp.CFertigH;
                }
                else
                {
                    foreC = einstDisp.COffenV;
                    backC = einstDisp.COffenH;
                }
            }
            if (data.Status == "S")
            {
                backC = einstDisp.CStornoH;
                foreC = einstDisp.CStornoV;
            }
            TimeSpan ts = DateTime.Now - data.DatumVon;
            int sectime = Convert.ToInt32(ts.TotalMinutes);
            if (sectime > einstDisp.TTimeWait)
            {
                if (data.Status == "F")
                {
                    foreC = einstDisp.CFertigV;
                    backC = einstDisp.CFertigH;
                }
                else
                {
                    backC = einstDisp.CWaitH;
                    foreC = einstDisp.CWaitV;
                }
            }
            lblZeit.Text = "Zeit: " + data.DatumVon.ToShortTimeString();

            lblBon.Text = "Bon: " + data.BonNr.ToString();
            btnTischAnz.Text = "Tisch: " + data.sTisch;
            this._tischnummer = data.Tisch;
            lblArbez.Font = einstDisp.DispFont;
            lblZeit.Font = einstDisp.DispFont;
            lblBon.Font = einstDisp.DispFont;
            lstVBon.Font = einstDisp.DispFont;
            btnTischAnz.Font = einstDisp.DispFont;
            // The background colour is set before the reservation check, so an error in that check
            // does not affect the tile colour.
            this.BackColor = backC;
            try
            {
                if (_rData != null)
                {
                    // The reservation's table is matched against lngTisch, not against Tisch.
                    if (_rData.Table== data.lngTisch)
                    {
                        btnResData.Visible = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // If the comparison throws, a message box reports it and the reservation button is
                // hidden.
                MessageBox.Show("Fehler: " + ex.Message);
                this.btnResData.Visible = false;
            }

        }
        #endregion

        /// <summary>
        /// Wired to Load in InitializeComponent. It does nothing.
        /// </summary>
        private void BonCtrl_Load(object sender, EventArgs e)
        {

        }
        #region Events
        internal void OnKasseDispDeleteGesBon(object o, KasseDisplayEvents e)
        {
            // Each On... method raises its event only if a handler is attached, so raising one
            // with no subscribers does nothing.
            if (KasseDispDeleteGesBon != null)
            {
                KasseDispDeleteGesBon(o, e);
            }

        }
        internal void OnKasseDispBonsReady(object o, KasseDisplayEvents e)
        {
            if (KasseDisplayBonsReady != null)
            {
                KasseDisplayBonsReady(o, e);
            }

        }
        /// <summary>
        /// Raises KasseDisplayBonEvent for any subscriber. No method shown in this class calls it.
        /// </summary>
        internal void OnKasseDisplayBonEvent(object o, KasseDisplayEvents e)
        {
            if (KasseDisplayBonEvent != null)
            {
                KasseDisplayBonEvent(o, e);
            }

        }

        internal void OnKasseDisplayDoubleClick(object o, KasseDisplayEvents e)
        {
            if (KasseDispDoubleClick != null)
            {
                KasseDispDoubleClick(o, e);
            }

        }
        #endregion
        #region



        /// <summary>
        /// Bound to the Fertig button. It sends every line currently in the list and does nothing
        /// when the list is empty.
        /// </summary>
        private void button1_Click(object sender, System.EventArgs e)
        {
            // The lines are collected in list order, which is the order SetItemToList added them.
            if(lstVBon.Items.Count > 0)
            {
                List<BonDisplayData> bons = new List<BonDisplayData>();
                foreach(ListViewItem lvw in lstVBon.Items)
                {
                    bons.Add((BonDisplayData)lvw.Tag);
                }
                this.OnKasseDispBonsReady(sender, new KasseDisplayEvents(bons));
            }
        }
        /// <summary>
        /// Hands all listed lines to the delete event and does nothing when the list is empty.
        /// </summary>
        private void btnDeletebon_Click(object sender, System.EventArgs e)
        {
            if (this.lstVBon.Items.Count > 0)
            {
                // A fresh list is built on each click, so the event handler gets its own list and
                // not the control's item collection.
                List<BonDisplayData> bons = new List<BonDisplayData>();
                foreach (ListViewItem lvw in lstVBon.Items)
                {
                    bons.Add((BonDisplayData)lvw.Tag);
                }
                OnKasseDispDeleteGesBon(sender, new KasseDisplayEvents(bons));


            }
        }
        /// <summary>
        /// This fires on a single click, despite the event name. The first selected line is
        /// recoloured with the open colours before the event is raised, so a finished or overdue
        /// line looks open afterwards.
        /// </summary>
        private void lstVBon_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (lstVBon.SelectedItems.Count > 0)
            {
                lstVBon.SelectedItems[0].BackColor = _einstDisp.COffenH;
                lstVBon.SelectedItems[0].ForeColor = _einstDisp.COffenV;
                // The event receives both the data and the ListViewItem, so a handler can change
                // that row further.
                BonDisplayData data = (BonDisplayData)lstVBon.SelectedItems[0].Tag;
                this.OnKasseDisplayDoubleClick(sender, new KasseDisplayEvents((BonDisplayData)lstVBon.SelectedItems[0].Tag
                    ,lstVBon.SelectedItems[0]));
            }

        }
        #endregion

        /// <summary>
        /// Opens the reservation info dialog modally with the stored reservation. For a tile built
        /// by the slip constructor the stored reservation is null, and that constructor hides this
        /// button.
        /// </summary>
        private void btnResData_Click(object sender, EventArgs e)
        {
            frmResInfo frm = new frmResInfo(this._rData);
            frm.ShowDialog();

        }

        private void ultraButton1_Click(object sender, EventArgs e)
        {
            // Passes bonList, which can hold lines that are not shown in lstVBon.
            if (this._getbons == null)
                return;
            // The message dialog gets the whole bonList, the waiter list from the data-access
            // object and the display settings, and is shown modally.
            frmSendMessage frm = new frmSendMessage(this.bonList,this._getbons.GetKellner(),_einstDisp);
            frm.ShowDialog();
        }

        private void ultraButton2_Click(object sender, EventArgs e)
        {
            // The dialog gets the table number and this tile's slip number.
            if (this._getbons == null)
                return;
            // The dialog is shown modally. A result other than OK changes nothing in this tile.
            Pelrivex.Kasse.Display.Forms.frmBonnummer frm = new Forms.frmBonnummer(this._getbons, this.Tischnummer,this._bonnummer);
            if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                decimal terminalBonNr=this._bonnummer;
                decimal kasseBonNr = frm.BonData.BonNr;
            }
        }

        /// <summary>
        /// Standard designer disposal: components is disposed only when disposing is true and the
        /// container exists, then the base control cleans up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Builds the tile: a one-column table fills the control, with the 101-pixel header panel
        /// docked at the top and the list below it. lblArbez sits directly on the control, disabled
        /// and auto-sized, and starts empty. The list has no column headers, and its columns are
        /// 50, 230 and 1 pixels wide. The Fertig button is wired to button1_Click, and the two
        /// Infragistics buttons open the BonNr and Nachricht dialogs.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.lblArbez = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.ultraButton2 = new Infragistics.Win.Misc.UltraButton();
            this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            this.lblKellner = new System.Windows.Forms.Label();
            this.btnResData = new System.Windows.Forms.Button();
            this.btnTischAnz = new Infragistics.Win.Misc.UltraButton();
            this.btnDeletebon = new System.Windows.Forms.Button();
            this.btnSetBonStatus = new System.Windows.Forms.Button();
            this.lblBon = new System.Windows.Forms.Label();
            this.lblZeit = new System.Windows.Forms.Label();
            this.lstVBon = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.tableLayoutPanel1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblArbez
            // 
            this.lblArbez.AutoSize = true;
            this.lblArbez.Enabled = false;
            this.lblArbez.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblArbez.Location = new System.Drawing.Point(3, 30);
            this.lblArbez.Name = "lblArbez";
            this.lblArbez.Size = new System.Drawing.Size(0, 20);
            this.lblArbez.TabIndex = 0;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetPartial;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lstVBon, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(299, 427);
            this.tableLayoutPanel1.TabIndex = 9;
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.Color.Snow;
            this.panel1.Controls.Add(this.ultraButton2);
            this.panel1.Controls.Add(this.ultraButton1);
            this.panel1.Controls.Add(this.lblKellner);
            this.panel1.Controls.Add(this.btnResData);
            this.panel1.Controls.Add(this.btnTischAnz);
            this.panel1.Controls.Add(this.btnDeletebon);
            this.panel1.Controls.Add(this.btnSetBonStatus);
            this.panel1.Controls.Add(this.lblBon);
            this.panel1.Controls.Add(this.lblZeit);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(6, 6);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(287, 101);
            this.panel1.TabIndex = 8;
            // 
            // ultraButton2
            // 
            this.ultraButton2.Location = new System.Drawing.Point(152, 51);
            this.ultraButton2.Name = "ultraButton2";
            this.ultraButton2.Size = new System.Drawing.Size(132, 23);
            this.ultraButton2.TabIndex = 12;
            this.ultraButton2.Text = "BonNr zuweisen";
            this.ultraButton2.Click += new System.EventHandler(this.ultraButton2_Click);
            // 
            // ultraButton1
            // 
            this.ultraButton1.Location = new System.Drawing.Point(152, 75);
            this.ultraButton1.Name = "ultraButton1";
            this.ultraButton1.Size = new System.Drawing.Size(132, 23);
            this.ultraButton1.TabIndex = 11;
            this.ultraButton1.Text = "Nachricht";
            this.ultraButton1.Click += new System.EventHandler(this.ultraButton1_Click);
            // 
            // lblKellner
            // 
            this.lblKellner.AutoSize = true;
            this.lblKellner.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblKellner.Location = new System.Drawing.Point(3, 77);
            this.lblKellner.Name = "lblKellner";
            this.lblKellner.Size = new System.Drawing.Size(56, 16);
            this.lblKellner.TabIndex = 10;
            this.lblKellner.Text = "Kellner";
            // 
            // btnResData
            // 
            this.btnResData.Location = new System.Drawing.Point(0, 75);
            this.btnResData.Name = "btnResData";
            this.btnResData.Size = new System.Drawing.Size(146, 25);
            this.btnResData.TabIndex = 9;
            this.btnResData.Text = "Reservierung";
            this.btnResData.UseVisualStyleBackColor = false;
            this.btnResData.Click += new System.EventHandler(this.btnResData_Click);
            // 
            // btnTischAnz
            // 
            appearance1.BackColor = System.Drawing.Color.Orange;
            appearance1.BackColor2 = System.Drawing.Color.Black;
            this.btnTischAnz.Appearance = appearance1;
            this.btnTischAnz.ButtonStyle = (Infragistics.Win.UIElementButtonStyle)22;
            this.btnTischAnz.Location = new System.Drawing.Point(-2, -2);
            this.btnTischAnz.Name = "btnTischAnz";
            this.btnTischAnz.Size = new System.Drawing.Size(148, 27);
            this.btnTischAnz.TabIndex = 8;
            this.btnTischAnz.Text = "ultraButton1";
            this.btnTischAnz.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            // 
            // btnDeletebon
            // 
            this.btnDeletebon.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnDeletebon.Location = new System.Drawing.Point(-2, 25);
            this.btnDeletebon.Name = "btnDeletebon";
            this.btnDeletebon.Size = new System.Drawing.Size(148, 24);
            this.btnDeletebon.TabIndex = 7;
            this.btnDeletebon.Text = "Bon löschen";
            this.btnDeletebon.UseVisualStyleBackColor = false;
            this.btnDeletebon.Click += new System.EventHandler(this.btnDeletebon_Click);
            // 
            // btnSetBonStatus
            // 
            this.btnSetBonStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSetBonStatus.Location = new System.Drawing.Point(-2, 48);
            this.btnSetBonStatus.Name = "btnSetBonStatus";
            this.btnSetBonStatus.Size = new System.Drawing.Size(148, 27);
            this.btnSetBonStatus.TabIndex = 4;
            this.btnSetBonStatus.Text = "Fertig";
            this.btnSetBonStatus.UseVisualStyleBackColor = false;
            this.btnSetBonStatus.Click += new System.EventHandler(this.button1_Click);
            // 
            // lblBon
            // 
            this.lblBon.AutoSize = true;
            this.lblBon.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBon.Location = new System.Drawing.Point(152, 25);
            this.lblBon.Name = "lblBon";
            this.lblBon.Size = new System.Drawing.Size(53, 25);
            this.lblBon.TabIndex = 1;
            this.lblBon.Text = "Bon";
            // 
            // lblZeit
            // 
            this.lblZeit.AutoSize = true;
            this.lblZeit.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblZeit.ForeColor = System.Drawing.Color.Crimson;
            this.lblZeit.Location = new System.Drawing.Point(153, 5);
            this.lblZeit.Name = "lblZeit";
            this.lblZeit.Size = new System.Drawing.Size(36, 20);
            this.lblZeit.TabIndex = 3;
            this.lblZeit.Text = "Zeit";
            // 
            // lstVBon
            // 
            this.lstVBon.BackColor = System.Drawing.Color.OldLace;
            this.lstVBon.BackgroundImageTiled = true;
            this.lstVBon.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            this.lstVBon.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstVBon.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lstVBon.FullRowSelect = true;
            this.lstVBon.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lstVBon.Location = new System.Drawing.Point(6, 116);
            this.lstVBon.Name = "lstVBon";
            this.lstVBon.Size = new System.Drawing.Size(287, 314);
            this.lstVBon.TabIndex = 6;
            this.lstVBon.UseCompatibleStateImageBehavior = false;
            this.lstVBon.View = System.Windows.Forms.View.Details;
            this.lstVBon.MouseClick += new System.Windows.Forms.MouseEventHandler(this.lstVBon_MouseClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "";
            this.columnHeader1.Width = 50;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "";
            this.columnHeader2.Width = 230;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Width = 1;
            // 
            // BonCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.lblArbez);
            this.Name = "BonCtrl";
            this.Size = new System.Drawing.Size(299, 427);
            this.Load += new System.EventHandler(this.BonCtrl_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        }
}
