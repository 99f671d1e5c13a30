/*
 * Displays one kitchen bon as a WinForms user control: a header panel with table, time, waiter and
 * bon number, followed by one row per BonDisplayData item appended through AddControl. Each row
 * pairs a quantity label named "ME" with a text label, and both are tagged with the item. Clicking
 * a row toggles a GreenYellow highlight and sets a print quantity, which is stored in
 * Variablen.DicPrintMenge and in _bonListToPrint. btnFertig or btnReady2 then hands either that
 * selection or the whole bon to listeners through KasseDisplayBonsReady. The parameterized
 * constructor must run first, because AddControl and the click handlers use the settings and lists
 * it sets up; CheckBonsControls later refreshes rows that already exist.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Pelrivex.Kasse.Display.Classes;
using Pelrivex.Kasse.Display.Forms;
using Pelrivex.Kasse.Display.Properties;



namespace Pelrivex.Kasse.Display.ControlsBon
{
    /// <summary>
    /// The designer-built header panels (pnCtrl and the compact pnCtrl2) sit at the top of
    /// flowLayoutPanel1, and every item row is appended below them in the order items are added.
    /// </summary>
    public class BonCtrl2 : UserControl
    {

        /// <summary>
        /// Collects each positive Bon2 value from items passed to AddControl, without removing
        /// duplicates. It is created only by the parameterized constructor, so it stays null after
        /// the parameterless one.
        /// </summary>
        private List<decimal> _lstBon2 = null;

        /// <summary>
        /// Display settings: colors, font, wait and new-bon durations, and the listing mode. Only
        /// the parameterized constructor sets it, yet AddControl, GetColor, AddLabel and the timer
        /// all read it.
        /// </summary>
        private BonDisplayEinst _einstDisp = null;
        /// <summary>
        /// Every item shown on this bon. AddControl appends without an ID check, while
        /// CheckBonsControls appends only unknown IDs.
        /// </summary>
        private List<BonDisplayData> _bonList;
        /// <summary>
        /// Items the user marked for printing, each with a PrintMenge. btnFertig inserts comment
        /// items into it by position, so the order of entries matters.
        /// </summary>
        private List<BonDisplayData> _bonListToPrint;
        /// <summary>
        /// Items flagged Umbuchung, filled by AddControl.
        /// </summary>
        private List<BonDisplayData> _bonListUmuchungen;
        /// <summary>
        /// The item clicked last while showArtikelKumuliert is on; it is sent with
        /// KasseShowArtikeKumuliert.
        /// </summary>
        private BonDisplayData _artikeKumData;
        /// <summary>
        /// When true, ClickLabel only raises KasseShowArtikeKumuliert instead of selecting
        /// quantities. btnInProgess_Click toggles it.
        /// </summary>
        private bool showArtikelKumuliert;
        /// <summary>
        /// The item passed to the constructor. Its NewBon and DatumVon drive the blinking NEU state
        /// and the UpdateBonNewBonStatus calls.
        /// </summary>
        private BonDisplayData _firstBon = null;
        private GetDisplayBonsPvsw _getbons = null;
        private InsertUpdateDisplayBonsPvsw _insertBons = null;
        /// <summary>
        /// Passed unchanged to UpdateBonNewBonStatus whenever the new-bon state is acknowledged.
        /// </summary>
        bool istablesorted = false;



        /// <summary>
        /// Set true by CheckIfAllReady only when every non-comment item has status "F" and
        /// Variablen.BBonsSofortLoeschen is on; owners read it through DeleteThisBon.
        /// </summary>
        bool deleteThisBon = false;
        public bool DeleteThisBon
        {
            get { return deleteThisBon; }
            set { deleteThisBon = value; }
        }

        /// <summary>
        ///     Set and get the _lstBon2 
        /// </summary>
        public List<decimal> LstBon2
        {
            get { return _lstBon2; }
            set { _lstBon2 = value; }
        }

        /// <summary>
        /// Copied from data.Tisch in the constructor and passed to frmBonnummer when the bon number
        /// is changed.
        /// </summary>
        int _tischnummer = 0;

        public int Tischnummer
        {
            get { return _tischnummer; }
            set { _tischnummer = value; }
        }

        /// <summary>
        /// Copied from data.BonNr in the constructor. The bon-change handler uses it as the old
        /// number.
        /// </summary>
        private decimal _bonnummer = 0;

        public decimal Bonnummer
        {
            get { return _bonnummer; }
        }

        /// <summary>
        /// Each event is raised only through its matching On... method, which checks for
        /// subscribers first.
        /// </summary>
        internal event KasseDisplayEventHandler KasseDisplayBonEvent;
        internal event KasseDisplayEventHandler KasseDispDoubleClick;
        internal event KasseDisplayEventHandler KasseDispDeleteGesBon;
        internal event KasseDisplayEventHandler KasseDisplayBonsReady;
        internal event KasseDisplayEventHandler KasseDisplayRefresh;
        internal event KasseDisplayEventHandler KasseDisplayUpdateProgress;
        internal event KasseDisplayEventHandler KasseShowArtikeKumuliert;

        /// <summary>
        /// Hands out the live list itself, so callers that change it also change what
        /// CheckIfAllReady and btnFertig_Click see.
        /// </summary>
        internal List<BonDisplayData> BonList
        {
            get { return _bonList; }
            set { _bonList = value; }
        }




        internal List<BonDisplayData> BonListUmuchungen
        {
            get { return _bonListUmuchungen; }
            set { _bonListUmuchungen = value; }
        }

        internal BonDisplayData ArtikelKumData
        {
            get { return _artikeKumData; }
            set { _artikeKumData = value; }
        }

        internal bool ShowArtikelKumuliert
        {
            get { return showArtikelKumuliert; }
            set { showArtikelKumuliert = value; }
        }

        /// <summary>
        /// Builds only the designer controls. _einstDisp, _lstBon2 and _firstBon stay null until
        /// the other constructor runs.
        /// </summary>
        public BonCtrl2()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Lays out the header from one item: picks the panel, shows time, bon, waiter, table and
        /// room, and sets the NEU blink state. Later items are added with AddControl.
        /// </summary>
        internal BonCtrl2(BonDisplayData data, BonDisplayEinst einstDisp, GetDisplayBonsPvsw getbons, InsertUpdateDisplayBonsPvsw insertBon, bool tablesorted):this()
        {

            // Compact mode moves btnFertig onto btnDelBon's spot and lblBon onto lblTgBez's spot.
            // btnNewBon and btnShowInvisBons then take lblBon's new spot (148,36 in the designer
            // layout), and the message and change buttons are hidden.
            if (Variablen.ShowSmallBon) 
            {
                btnFertig.Location = btnDelBon.Location;
                lblBon.Location = lblTgBez.Location;
                btnMessage.Visible = false;
                btnChangeBon.Visible = false;
                btnNewBon.Location = lblBon.Location;
                btnShowInvisBons.Location = btnNewBon.Location;
            }

            // Listing-only mode shows pnCtrl2, which holds just a time label and btnReady2.
            // btnReady2 runs the same btnFertig_Click as the full header.
            if (einstDisp.OnlyBonListing)
            {
                pnCtrl.Visible = false;
                pnCtrl2.Visible = true;
            }
            else
            {
                pnCtrl2.Visible = false;
            }
            istablesorted = tablesorted;
            _firstBon = data;
            _getbons = getbons;
            _insertBons = insertBon;
            if (_bonList == null)
                _bonList = new List<BonDisplayData>();

            if (_bonListUmuchungen == null)
                _bonListUmuchungen = new List<BonDisplayData>();

            _lstBon2 = new List<decimal>();
            _einstDisp = einstDisp;
            TimeSpan ts = DateTime.Now - data.DatumVon;
            int minutes = Convert.ToInt32(ts.TotalMinutes);


            //neuer Bon markieren und mit Blinken darstellen
            if (_einstDisp.NeueBonsgraf && data.NewBon)
            {
                // tmBon fires every 1000 ms (set in InitializeComponent), and tmBon_Tick
                // alternates the header color until the bon is acknowledged or NeueBonsDuration
                // has passed.
                this.btnNewBon.Visible = true;
                tmBon.Start();
                tmBon.Enabled = true;
            }
            else
            {
                tmBon.Stop();
                tmBon.Enabled = false;
                this.btnNewBon.Visible = false;
            }

            // The time goes into whichever header panel is visible, formatted as a short time in
            // the current culture.
            if(einstDisp.OnlyBonListing)
                lblZeit2.Text = "Zeit: " + data.DatumVon.ToShortTimeString();
            else
                lblZeit.Text = "Zeit: " + data.DatumVon.ToShortTimeString();
            // The check is done on the invariant string, so it depends on the decimal's stored
            // scale. For example, 12.00 gives "12.00", matches, and is shown black as "Bon: 12",
            // while 12.50 is shown red as "Bon: 12.50".
            string sBonNr = data.BonNr.ToString(CultureInfo.InvariantCulture);
            //zeigt Bon 2 rot an
            if (sBonNr.Contains(",00") || sBonNr.Contains(".00"))
            {
                lblBon.Appearance.ForeColor = Color.Black;
                lblBon.Text = "Bon: " + Convert.ToInt32(data.BonNr);
            }
            else
            {
                lblBon.Text = "Bon: " + data.BonNr;
                lblBon.Appearance.ForeColor = Color.Red;
            }


            // In-progress bons get a yellow header and the works icon. CheckBonsControls applies
            // the same rule on every update.
            if (data.Inbearbeitung)
            {
                pnCtrl.BackColor = Color.Yellow;
                btnInProgess.Appearance.ImageBackground = Resources.works_icon;
            }
            else
            {
                pnCtrl.BackColor = Color.LightSkyBlue;
                btnInProgess.Appearance.ImageBackground = Resources.Norton_System_Works_icon;
            }

            // With an empty SynchKennzeichen, btnInProgess is shown only when
            // ShowOneArtikelKumuliert is on. Otherwise its designer visibility stays.
            if (string.IsNullOrEmpty(Variablen.SynchKennzeichen))
            {
                btnInProgess.Visible = false;
                if (Variablen.ShowOneArtikelKumuliert)
                {
                    btnInProgess.Visible = true;
                        
                }
                else
                    btnInProgess.Visible = false;
            }
            
            lblBediener.Text = "Bd: " + data.KellnerBez;

            if (Variablen.BTischgruppenBez)
            {
                lblTgBez.Appearance.ForeColor = Color.Red;
                lblTgBez.Visible = true;
                lblTgBez.Text = data.Tischgruppenbez;
            }
            else
                lblTgBez.Visible = false;


            // The room label appears only when a formatted room number exists.
            if (string.IsNullOrEmpty(data.GetFormatedZimmernummer))
                lblZimmer.Visible = false;
            else
            {
                lblZimmer.Visible = true;
                lblZimmer.Text = data.GetFormatedZimmernummer;
            }
            
            //wenn Bons sofort gelöscht werden sollen, ist der Button unsichtbar
            if (Variablen.BBonsSofortLoeschen)
                btnDelBon.Visible = false;
            else
                btnDelBon.Visible = true;

            // For BonNr 0 the table label keeps its designer text "Tisch".
            if (data.BonNr != 0)
            {

                lblTisch.Text = data.IsKommaTisch ? "Tisch: " + data.sTisch : "Tisch: " + data.sTischOhneKomma;
            }


            //wegen evtl BonChangeRefreshen
            _tischnummer = data.Tisch;
            // Kept so the bon-change dialog knows which number to move items away from.
            _bonnummer = data.BonNr;
            // Starts each bon with an empty print selection.
            _bonListToPrint = new List<BonDisplayData>();

            
        }

        /// <summary>
        /// Farben
        /// </summary>
        public ControlColor GetColor(BonDisplayData data)
        {
            // Colors are decided by later rules overriding earlier ones. Status "O" or "F" picks
            // the open or finished pair, Beilage "J" picks finished only for "F", and "S" or
            // Storno picks storno. Umbuchung forces white/black, and age beyond TTimeWait then
            // overrides everything except storno. Any other status stays gray/black. ClickLabel
            // and the Sortkz group code use this to restore a row after deselection; the
            // GreenYellow to-do color is not included.
            Color cBack = Color.Gray;
            Color cFore = Color.Black;

            try
            {

                if (data.Status == "O")
                {
                    cFore = _einstDisp.COffenV;
                    cBack = _einstDisp.COffenH;
                }
                if (data.Status == "F")
                {
                    cFore = _einstDisp.CFertigV;
                    cBack = _einstDisp.CFertigH;
                }
                if (data.Beilage == "J")
                {
                    if (data.Status == "F")
                    {
                        cFore = _einstDisp.CFertigV;
                        cBack = _einstDisp.CFertigH;
                    }
                    else
                    {
                        cFore = _einstDisp.COffenV;
                        cBack = _einstDisp.COffenH;
                    }

                }
                if (data.Status == "S" || data.Storno)
                {
                    cBack = _einstDisp.CStornoH;
                    cFore = _einstDisp.CStornoV;

                }

                if (data.Umbuchung)
                {
                    cBack = Color.White;
                    cFore = Color.Black;
                }


                // Age is rounded to whole minutes, with .5 going to the even number. Example: with
                // TTimeWait 15, an open item aged 20 minutes gets CWait colors, even if Umbuchung
                // had set white before.
                TimeSpan ts = DateTime.Now - data.DatumVon;
                int minutes = Convert.ToInt32(ts.TotalMinutes);
                if (minutes > _einstDisp.TTimeWait)
                {
                    if (!data.Storno)
                    {
                        if (data.Status == "F")
                        {
                            cFore = _einstDisp.CFertigV;
                            cBack = _einstDisp.CFertigH;
                        }
                        else
                        {
                            cBack = _einstDisp.CWaitH;
                            cFore = _einstDisp.CWaitV;
                        }
                    }
                }
                return new ControlColor(cBack, cFore);
            }
            catch (Exception)
            {
                return new ControlColor(cBack, cFore);
            }


        }
           


        /// <summary>
        /// Registers an item and draws its row. The item is appended to _bonList, a positive Bon2
        /// is recorded, the colors are computed like GetColor, and the row is built as labels or a
        /// picture. Because the item enters _bonList before drawing, it stays counted even if the
        /// row fails.
        /// </summary>
        public void AddControl(EnumControls enumCtrl, BonDisplayData data)
        {



            if (_bonList == null)
                _bonList = new List<BonDisplayData>();
        
            _bonList.Add(data);
            if (data.Bon2 > 0)
                _lstBon2.Add(data.Bon2);

            Color cBack = Color.Gray;
            Color cFore = Color.Black;

            if (data.Status == "O")
            {
                cFore = _einstDisp.COffenV;
                cBack = _einstDisp.COffenH;
            }
            if (data.Status == "F")
            {
                cFore = _einstDisp.CFertigV;
                cBack = _einstDisp.CFertigH;
            }
            if (data.Beilage == "J")
            {
                if (data.Status == "F")
                {
                    cFore = _einstDisp.CFertigV;
                    cBack = _einstDisp.CFertigH;
                }
                else
                {
                    cFore = _einstDisp.COffenV;
                    cBack = _einstDisp.COffenH;
                }
            }
            if (data.Status == "S" || data.Storno)
            {
                cBack = _einstDisp.CStornoH;
                cFore = _einstDisp.CStornoV;
            }

            if (data.Umbuchung)
            {
                cBack = Color.White;
                cFore = Color.Black;
            }




            // This uses the same rounded-minute age rule as GetColor.
            TimeSpan ts = DateTime.Now - data.DatumVon;
            int minutes = Convert.ToInt32(ts.TotalMinutes);
            if (minutes > _einstDisp.TTimeWait)
            {
                if (!data.Storno)
                {
                    if (data.Status == "F")
                    {
                        cFore = _einstDisp.CFertigV;
                        cBack = _einstDisp.CFertigH;
                    }
                    else
                    {
                        cBack = _einstDisp.CWaitH;
                        cFore = _einstDisp.CWaitV;
                    }
                }

            }

            // The to-do green is applied after the age rule, so it beats wait colors. Umbuchung
            // below still beats it.
            if (data.IsOnToDoListe)
            {
                cBack = Color.GreenYellow;
                cFore = Color.Black;
            }

            // White/black wins last here, and the item is also kept in _bonListUmuchungen.
            if (data.Umbuchung)
            {
                cBack = Color.White;
                cFore = Color.Black;
                _bonListUmuchungen.Add(data);
            }



            // Other EnumControls values draw nothing, but the item already sits in _bonList.
            switch (enumCtrl)
            {
                case EnumControls.Label:
                    AddLabel(data, cBack, cFore);
                    break;
                case EnumControls.PictureBox:
                    AddPictureBox(data, cBack, cFore);
                    break;
                default:
                    break;
            }


            //neuer Bon markieren und mit Blinken darstellen
            if (_einstDisp.NeueBonsgraf && data.NewBon)
            {
                // The blink state is re-evaluated for every added item, so the last item decides.
                // An item without NewBon stops a timer the constructor started.
                this.btnNewBon.Visible = true;
                tmBon.Start();
                tmBon.Enabled = true;
            }
            else
            {
                tmBon.Stop();
                tmBon.Enabled = false;
                this.btnNewBon.Visible = false;
            }

           
              

        }

        /// <summary>
        /// Builds a 25 px high row. It holds a 50 px quantity label named "ME" and a text label
        /// filling the rest. Example: with flowLayoutPanel1 at its designer width of 322, the row
        /// is 319 px wide and the text label 269 px.
        /// </summary>
        private void AddLabel(BonDisplayData data, Color cBack, Color cFore)
        {
            try
            {
                UltraLabel label = new UltraLabel();
                label.Margin = new Padding(0);
                UltraLabel labelMe = new UltraLabel();
                labelMe.Name = "ME";
                labelMe.Margin = new Padding(0);
                FlowLayoutPanel fpanel = new FlowLayoutPanel();
                fpanel.FlowDirection = FlowDirection.LeftToRight;
                fpanel.Size = new Size(flowLayoutPanel1.Size.Width - 3, 25);
                fpanel.BorderStyle = BorderStyle.None;
                fpanel.Margin = new Padding(1);
                fpanel.Tag = data;
                label.WrapText = true;


                int wMe = 50;
                labelMe.Size = new Size(wMe, 25);
                label.Size = new Size(flowLayoutPanel1.Size.Width - 3 - wMe, 25);


                string kommentarZn = string.Empty;

                // A saved print quantity for this ID, kept from an earlier build, is restored onto
                // the item. Without one, PrintMenge is reset to 0.
                if (Variablen.DicPrintMenge.ContainsKey(data.ID))
                {
                    data.PrintMenge = Variablen.DicPrintMenge[data.ID].Printmenge;
                    labelMe.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    labelMe.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;
                    label.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    label.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].BackColor;
                }
                else
                    data.PrintMenge = 0;



                // With Menge2 > 0 or a nonzero Menge, the text is ArBez padded to 17 plus the
                // price with two decimals in the current culture (when prices are enabled and
                // positive), else ArBez padded to 100. The quantity reads "PrintMenge/Menge", such
                // as "2/5", or just "5". When both quantities are zero, the text is indented by
                // ten spaces and has no quantity.
                if (data.Menge2 > 0)
                {
                    if (Variablen.EnablePrice && data.Preis > 0f)
                        label.Text = data.ArBez.PadRight(17) + string.Format("{0:F2}", data.Preis);
                    else
                        label.Text = data.ArBez.PadRight(100);
                    if (data.PrintMenge > 0)
                    {
                        labelMe.Text = data.PrintMenge.ToString() + "/" + data.Menge.ToString();
                    }
                    else
                    {
                        labelMe.Text = data.Menge.ToString();
                    }
                }
                else
                {
                    if (data.Menge == 0)
                    {
                        label.Text = "          " + kommentarZn + data.ArBez.PadRight(100);
                        labelMe.Text = string.Empty;
                    }
                    else
                    {
                        if (Variablen.EnablePrice && data.Preis > 0f)
                            label.Text = data.ArBez.PadRight(17) + string.Format("{0:F2}", data.Preis);
                        else
                            label.Text = data.ArBez.PadRight(100);
                        if (data.PrintMenge > 0)
                        {
                            labelMe.Text = data.PrintMenge.ToString() + "/" + data.Menge.ToString();
                        }
                        else
                        {
                            labelMe.Text = data.Menge.ToString();
                        }
                    }
                }

                // These colors come from AddControl's rules and are overridden just below when a
                // print quantity is stored.
                label.Font = _einstDisp.DispFont;
                label.Appearance.ForeColor = cFore;
                label.Appearance.BackColor = cBack;

                labelMe.Font = _einstDisp.DispFont;
                labelMe.Appearance.ForeColor = cFore;
                labelMe.Appearance.BackColor = cBack;


                //wenn Druckmenge vorhanden
                if (Variablen.DicPrintMenge.ContainsKey(data.ID))
                {
                    labelMe.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    labelMe.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;
                    label.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    label.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;
                    
                }

               // Border setzen
                label.BorderStyleOuter = UIElementBorderStyle.Solid;
                labelMe.BorderStyleOuter = UIElementBorderStyle.Solid;
                // Combi bons are drawn struck out with an inset border. ClickLabel only toggles
                // their highlight and never assigns a quantity.
                if (data.IsCombiBon)
                {
                    label.BorderStyleInner = UIElementBorderStyle.InsetSoft;
                    labelMe.BorderStyleInner = UIElementBorderStyle.InsetSoft;
                    Font font = new Font(_einstDisp.DispFont, FontStyle.Strikeout);
                    labelMe.Font = font;
                    label.Font = font;
                }

                // Both labels share one handler. ClickLabel tells them apart by the Name "ME".
                label.Click += new EventHandler(label_Click);
                labelMe.Click += new EventHandler(label_Click);

                // The tag is how CheckControlsSetMenge, CheckControlsSetMengeSortkz and
                // CheckBonsControls find this item's labels by ID.
                label.Tag = data;
                labelMe.Tag = data;


                // The "ME" label is added first, so it is the first tagged control the row scans
                // meet.
                fpanel.Controls.Add(labelMe);
                fpanel.Controls.Add(label);
                // Without wrapping, the two labels stay on one line even if the text label is
                // wide.
                fpanel.WrapContents = false;

                //label wird für cross bons doch noch benötigt.
                data.label = label;
                // Holding both labels on the item lets ClickLabel and the Sortkz group code
                // recolor them directly.
                data.labelMe = labelMe;

                // Finished rows are hidden when ReadyBonsSetInvisible is on, and btnShowInvisBons
                // appears so they can be shown again.
                if (data.Status == "F" && Variablen.ReadyBonsSetInvisible)
                {
                    this.btnShowInvisBons.Visible = true;
                    fpanel.Visible = false;
                }

                flowLayoutPanel1.Controls.Add(fpanel);
            }

            catch (Exception ex)
            {
                // On any failure an error label takes the row's place, and the item stays in
                // _bonList.
                UltraLabel label = new UltraLabel();
                label.WrapText = true;
                label.Text = "Fehler: " + ex.Message;
                label.Font = _einstDisp.DispFont;


                flowLayoutPanel1.Controls.Add(label);
            }

        }

        /// <summary>
        /// Shows the file named by FilenameBeilage at its own height, 10 px narrower than the list.
        /// A missing file gives a text notice. Other errors add a notice and are rethrown to
        /// AddControl's caller.
        /// </summary>
        private void AddPictureBox(BonDisplayData data, Color cBlack, Color CFore)
        {
            try
            {

                PictureBox pb = new PictureBox();
                pb.Tag = data;
                if (File.Exists(data.FilenameBeilage))
                {
                    Image img = Image.FromFile(data.FilenameBeilage);
                    pb.Size = new Size(flowLayoutPanel1.Size.Width - 10, img.Height);
                    pb.BackgroundImageLayout = ImageLayout.Center;
                    pb.BackgroundImage = img;
                    // Clicking the picture reports the whole item quantity through
                    // KasseDispDoubleClick.
                    pb.Click += new EventHandler(pic_Click);

                    if (data.Status == "F" && Variablen.ReadyBonsSetInvisible)
                    {
                        this.btnShowInvisBons.Visible = true;
                        pb.Visible = false;
                    }
                    flowLayoutPanel1.Controls.Add(pb);

                }
                else
                {
                    UltraLabel label = new UltraLabel();
                    label.WrapText = true;
                    label.Text = "Beilage File nicht vorhanden";
                    label.Font = _einstDisp.DispFont;
                    flowLayoutPanel1.Controls.Add(label);
                }
            }
            catch (Exception ex)
            {

                UltraLabel label = new UltraLabel();
                label.WrapText = true;
                label.Text = "Fehler PictureBox Beilage " + ex.Message;
                label.Font = _einstDisp.DispFont;
                flowLayoutPanel1.Controls.Add(label);
                throw;
            }
        }

        /// <summary>
        /// Sends the full bon list with the clicked item and its full Menge.
        /// </summary>
        private void pic_Click(object sender, EventArgs e)
        {
            PictureBox pb = sender as PictureBox;
            BonDisplayData data = pb.Tag as BonDisplayData;

            int menge = data.Menge;

            OnKasseDisplayDoubleClick(sender, new KasseDisplayEvents(_bonList, data, menge));

        }

        /// <summary>
        /// Keeps the print-quantity dictionary in line with the rows. A quantity of 0 removes the
        /// ID, a nonzero one updates or adds it with colors, and 0 for an unknown ID does nothing.
        /// Example: ("A", 3) stores 3 with GreenYellow/Black, and a later ("A", 0) drops it.
        /// </summary>
        private void UpdatePrintmengeInList(string id, int printmenge, Color b, Color f)
        {
            if (Variablen.DicPrintMenge == null)
                Variablen.DicPrintMenge = new Dictionary<string, cColorAmount>();

            if (Variablen.DicPrintMenge.ContainsKey(id))
            {
                if (printmenge == 0)
                {
                    Variablen.DicPrintMenge.Remove(id);
                }
                else
                {
                    Variablen.DicPrintMenge[id].Printmenge = printmenge;
                    Variablen.DicPrintMenge[id].BackColor = b;
                    Variablen.DicPrintMenge[id].ForeColor = f;
                }

            }
            else
            {
                if (printmenge != 0)
                    Variablen.DicPrintMenge.Add(id, new cColorAmount(printmenge, b, f));
            }

        }

        /// <summary>
        /// Handles a click on either label of a row. In accumulated mode it only reports the item.
        /// Otherwise it toggles the highlight, skips finished and combi items, and sets a print
        /// quantity that is recorded in DicPrintMenge and _bonListToPrint.
        /// </summary>
        private void ClickLabel(object sender)
        {

            if (_bonListToPrint == null)
                _bonListToPrint = new List<BonDisplayData>();

            UltraLabel lbl = sender as UltraLabel;
            BonDisplayData data = lbl.Tag as BonDisplayData;

            //aus dichterTischplan 
            //soll nur den Artikelkummulierten Screen anzeigen
            if (showArtikelKumuliert)
            {

                //für eventuelle spätere Anzeigen des ganzen Tisches beim changeTable
                _artikeKumData = data;

                // This mode changes no colors or quantities.
                OnKasseShowArtikeKumuliert(sender, new KasseDisplayEvents(_artikeKumData));

            }
            else
            {
                int menge = 0;

                // Finished items react to clicks only in accumulated mode.
                if (data.Status == "F") return;


                // The selection state lives in the label color itself: GreenYellow means selected,
                // and deselecting restores GetColor's colors. Each of the two labels is toggled by
                // its own current color.
                if (!data.isKommentarArtikel)
                {
                    if (data.label != null)
                    {
                        if (data.label.Appearance.BackColor == Color.GreenYellow)
                        {

                            ControlColor color = GetColor(data);
                            data.label.Appearance.BackColor = color.BackColor;
                            data.label.Appearance.ForeColor = color.ForeColor;

                        }
                        else
                        {
                            data.label.Appearance.BackColor = Color.GreenYellow;
                            data.label.Appearance.ForeColor = Color.Black;
                        }

                    }

                    if (data.labelMe != null)
                    {
                        if (data.labelMe.Appearance.BackColor == Color.GreenYellow)
                        {

                            ControlColor color = GetColor(data);
                            data.labelMe.Appearance.BackColor = color.BackColor;
                            data.labelMe.Appearance.ForeColor = color.ForeColor;

                        }
                        else
                        {
                            data.labelMe.Appearance.BackColor = Color.GreenYellow;
                            data.labelMe.Appearance.ForeColor = Color.Black;
                        }

                    }

                }
                else
                {//else kommentarArtikel
                    // For comment items, the main label's color decides, and both labels get the
                    // same new color.
                    if (data.isKommentarArtikel)
                    {
                        if (data.label.Appearance.BackColor == Color.GreenYellow)
                        {
                            ControlColor color = GetColor(data);
                            if (data.label != null)
                            {
                                data.label.Appearance.BackColor = color.BackColor;
                                data.label.Appearance.ForeColor = color.ForeColor;
                            }
                            if (data.labelMe != null)
                            {
                                data.labelMe.Appearance.BackColor = color.BackColor;
                                data.labelMe.Appearance.ForeColor = color.ForeColor;
                            }

                        }
                        else
                        {
                            if (data.label != null)
                            {
                                data.label.Appearance.BackColor = Color.GreenYellow;
                                data.label.Appearance.ForeColor = Color.Black;
                            }
                            if (data.labelMe != null)
                            {
                                data.labelMe.Appearance.BackColor = Color.GreenYellow;
                                data.labelMe.Appearance.ForeColor = Color.Black;
                            }


                        }
                    }


                }




                // Combi bons stop here with only the color toggled.
                if (data.IsCombiBon) return;



                //Zifferneingabe
                if (lbl.Name == "ME" && data.Status != "F")
                {
                    if (data.Menge > 1)
                    {
                        FrmZifferneingabe f = new FrmZifferneingabe(data);
                        if (f.ShowDialog() == DialogResult.OK)
                        {
                            menge = f.Uebergabemenge;
                            if (menge == 0)
                            {
                                data.PrintMenge = 0;
                                UpdatePrintmengeInList(data.ID, 0, Color.GreenYellow, Color.Black);
                                CheckControlsSetMenge(0, data, true);
                                _bonListToPrint.Remove(data);

                            }
                            else
                            {

                                lbl.Text = menge.ToString() + "/" + data.Menge.ToString();
                                data.PrintMenge = menge;


                                UpdatePrintmengeInList(data.ID, menge, Color.GreenYellow, Color.Black);
                                if (!_bonListToPrint.Contains(data))
                                    _bonListToPrint.Add(data);
                            }

                        }
                    }
                    else
                    {
                        menge = 1;

                        lbl.Text = menge.ToString() + "/" + data.Menge.ToString();
                        data.PrintMenge = menge;
                        UpdatePrintmengeInList(data.ID, menge, Color.GreenYellow, Color.Black);
                        if (!_bonListToPrint.Contains(data))
                            _bonListToPrint.Add(data);

                    }

                }
                else
                {
                    // Clicking the text selects or clears the full quantity. A comment item
                    // instead toggles its whole Sortkz group.
                    menge = data.Menge;

                    if (data.isKommentarArtikel)
                    {
                        // This must run before the flag flips. It reads false as select the group
                        // and true as clear it.
                        CheckControlsSetMengeSortkz(data);
                        if (!data.PrintmengeProSorzkz)
                            data.PrintmengeProSorzkz = true;
                        else
                        {
                            data.PrintmengeProSorzkz = false;
                        }
                    }
                    else
                    {
                        //der Artikel steht bereits auf vollständig.
                        //deshalb keine Menge zuviel drucken
                        if (menge == data.PrintMenge)
                        {
                            // Example: Menge 4 with PrintMenge 4 becomes 0 and clears the
                            // selection. Menge 4 with PrintMenge 2 becomes a full "4/4" selection.
                            menge = 0;
                        }

                        if (menge == 0)
                        {
                            data.PrintMenge = 0;
                            UpdatePrintmengeInList(data.ID, 0, Color.GreenYellow, Color.Black);
                            CheckControlsSetMenge(0, data, true);
                            _bonListToPrint.Remove(data);

                        }
                        else
                        {
                            CheckControlsSetMenge(menge, data, false);

                            data.PrintMenge = menge;
                            UpdatePrintmengeInList(data.ID, menge, Color.GreenYellow, Color.Black);
                            if (!_bonListToPrint.Contains(data))
                                _bonListToPrint.Add(data);



                        }
                    }


                }



            }
        }

        /// <summary>
        /// Nur für nicht KommentarArtikel aufgerufen
        /// </summary>
        private void CheckControlsSetMenge(int menge, BonDisplayData data, bool reset)
        {
            // Rewrites the "ME" text of the rows whose tag has the given ID: Menge on reset,
            // otherwise "menge/Menge", such as "2/5". The header panels are plain Panels and are
            // skipped. A row is left as soon as a tagged control with another ID is met, which is
            // its first label.
            foreach (Control panel in flowLayoutPanel1.Controls)
            {
                if (panel is FlowLayoutPanel)
                {
                    foreach (Control ctrl in panel.Controls)
                    {
                        if (ctrl.Tag != null)
                        {
                            BonDisplayData datac = ctrl.Tag as BonDisplayData;
                            if (data.ID == datac.ID)
                            {
                                if (reset)
                                {
                                    if (ctrl.Name == "ME")
                                    {
                                        ctrl.Text = data.Menge.ToString();
                                    }
                                }
                                else
                                {
                                    if (ctrl.Name == "ME")
                                    {
                                        ctrl.Text = menge.ToString() + "/" + data.Menge.ToString();
                                    }
                                }

                            }
                            else
                            {
                                break;//nach einer Gruppe aufhören. Bezieht sich auch auf die Ausgabe _bonListToPrint.Add(data); oben
                            }
                        }

                    }
                }

            }
        }


        /// <summary>
        /// Nur für KommentarArtikel aufgerufen
        /// </summary>
        private void CheckControlsSetMengeSortkz(BonDisplayData datakomm)
        {
            // For a comment item, recolors every other row with the same Sortkz. Comment rows turn
            // GreenYellow when selecting, or take the comment item's GetColor colors when
            // clearing. On other rows' "ME" labels, selecting sets PrintMenge to Menge and shows
            // "3/3" for Menge 3, while clearing resets it to 0 and shows "3". Rows of another
            // Sortkz are left at their first label.
            foreach (Control panel in flowLayoutPanel1.Controls)
            {
                if (panel is FlowLayoutPanel)
                {
                    foreach (Control ctrl in panel.Controls)
                    {
                        if (ctrl.Tag != null)
                        {
                            BonDisplayData datax = ctrl.Tag as BonDisplayData;

                            //nur datax KommentarArtikel
                            if (datax.isKommentarArtikel)
                            {

                                if (datax != datakomm)
                                    if (datax.Sortkz == datakomm.Sortkz)
                                    {
                                        if (!datakomm.PrintmengeProSorzkz)
                                        {
                                            if (datax.label != null)
                                            {
                                                datax.label.Appearance.BackColor = Color.GreenYellow;
                                                datax.label.Appearance.ForeColor = Color.Black;
                                            }
                                            if (datax.labelMe != null)
                                            {
                                                datax.labelMe.Appearance.BackColor = Color.GreenYellow;
                                                datax.labelMe.Appearance.ForeColor = Color.Black;
                                            }
                                        }
                                        else
                                        {
                                            ControlColor cc = GetColor(datakomm);
                                            if (datax.label != null)
                                            {
                                                datax.label.Appearance.BackColor = cc.BackColor;
                                                datax.label.Appearance.ForeColor = cc.ForeColor;
                                            }
                                            if (datax.labelMe != null)
                                            {
                                                datax.labelMe.Appearance.BackColor = cc.BackColor;
                                                datax.labelMe.Appearance.ForeColor = cc.ForeColor;
                                            }
                                        }
                                    }

                            }
                            else
                            {

                                //nur datax != KommentarArtikel
                                if (datakomm.Sortkz == datax.Sortkz)
                                {

                                    if (ctrl.Name == "ME")
                                    {
                                        if (datakomm.PrintmengeProSorzkz)
                                        {
                                            ControlColor cc = GetColor(datakomm);
                                            datax.PrintMenge = 0;
                                            UpdatePrintmengeInList(datax.ID, 0, cc.BackColor, cc.ForeColor);
                                            ctrl.Text = datax.Menge.ToString();

                                            if (datax.label != null)
                                            {
                                                datax.label.Appearance.BackColor = cc.BackColor;
                                                datax.label.Appearance.ForeColor = cc.ForeColor;
                                            }
                                            if (datax.labelMe != null)
                                            {
                                                datax.labelMe.Appearance.BackColor = cc.BackColor;
                                                datax.labelMe.Appearance.ForeColor = cc.ForeColor;
                                            }
                                        }
                                        else
                                        {
                                            // Group selection updates PrintMenge and the
                                            // dictionary but does not add these items to
                                            // _bonListToPrint.
                                            datax.PrintMenge = datax.Menge;
                                            UpdatePrintmengeInList(datax.ID, datax.Menge, Color.GreenYellow, Color.Black);
                                            if (datax.label != null)
                                            {
                                                datax.label.Appearance.BackColor = Color.GreenYellow;
                                                datax.label.Appearance.ForeColor = Color.Black;
                                            }
                                            if (datax.labelMe != null)
                                            {
                                                datax.labelMe.Appearance.BackColor = Color.GreenYellow;
                                                datax.labelMe.Appearance.ForeColor = Color.Black;

                                            }
                                            ctrl.Text = datax.Menge.ToString() + "/" + datax.Menge.ToString();
                                        }


                                    }
                                }
                                else
                                    break;//nach einer Sortkzgruppe aufhören.

                            }
                        }

                    }
                }

            }
        }


        private void label_Click(object sender, EventArgs e)
        {
            // Click events from both row labels end here.
            ClickLabel(sender);

        }

        private void ultraButton2_Click(object sender, EventArgs e)
        {

            // This is btnChangeBon's handler. After the user picks a target bon, every item of
            // this bon is moved from _bonnummer to the new number. An item whose Sortkz already
            // has comment items in the target has its own comment article deleted first. Listeners
            // then get KasseDisplayRefresh.
            frmBonnummer f = new frmBonnummer(_getbons, _tischnummer, _bonnummer);
            if(f.ShowDialog() == DialogResult.OK)
            {
                decimal oldBon = _bonnummer;
                decimal newBon =f.BonData.BonNr;

                foreach (BonDisplayData data in _bonList)
                {
                    if (CheckKommentarartikel(f.BonData, data.Sortkz))
                    {
                        _insertBons.DeleteKommentarArtikel(data);
                        _insertBons.UpdateBonnummer(oldBon, newBon, data.ID);

                    }
                    else
                    {
                        _insertBons.UpdateBonnummer(oldBon, newBon, data.ID);
                    }
                }

                OnKasseDisplayRefresh(sender, new KasseDisplayEvents(_bonList));
            }

        }

        /// <summary>
        /// nur bei BonCombiBonGroup wegen Combbons nötig
        /// </summary>
        private bool CheckKommentarartikel(BonDisplayData data, int sortkz)
        {
            // Reports whether the given bon holds comment items with this Sortkz. Any exception
            // from the lookup counts as none, so the caller only renumbers.
            try
            {
                List<BonDisplayData> lstBon2 = _getbons.GetBonfromBondataKommentarArtikel(data, sortkz);
                if (lstBon2.Count > 0)
                {

                    return true;
                }
                return false;
            }
            catch (Exception)
            {

                return false;
            }
        }

        private void btnMessage_Click_1(object sender, EventArgs e)
        {
            // Opens the message dialog modally with this bon's items and the waiter list from
            // _getbons.
            frmSendMessage f = new frmSendMessage(_bonList, _getbons.GetKellnerKadbsql(), _einstDisp);
            f.ShowDialog();
        }

        /// <summary>
        /// nur bei Einzelbestellung notwendig
        /// </summary>
        public void ClearBonList()
        {
            // Empties the item list only. Rows already drawn, _lstBon2 and the print selection
            // stay.
            if (_bonList != null)
                _bonList.Clear();
        }

        /// <summary>
        /// zeigt die Bons die auf Fertig stehen aber noch nicht verteilt sind
        /// </summary>
        /// <param name="setVisible"></param>
        public void ShowInvisibleBons(bool setVisible)
        {
            // Walks the Panel children of the list, which includes the row panels since
            // FlowLayoutPanel derives from Panel. With setVisible false, finished rows are hidden.
            // pnCtrl2, tagged with the string "F", is skipped. Any other hidden panel then takes
            // setVisible, so true reveals every hidden one.
            flowLayoutPanel1.ResumeLayout(true);
            foreach (Control panel in flowLayoutPanel1.Controls)
            {
                if (panel is Panel)
                {
                    if (panel.Tag is BonDisplayData && !setVisible)
                    {
                        if (((BonDisplayData)panel.Tag).Status =="F")
                        {
                            panel.Visible = false;
                        }
                    }

                    if (panel.Tag != null)
                    {
                        if (panel.Tag.ToString() == "F")
                        {
                            continue;
                        }
                    }


                    if(!panel.Visible)
                        panel.Visible = setVisible;




                }


            }
            // Layout is resumed and forced so the list resizes to the changed visibility.
            flowLayoutPanel1.ResumeLayout();
            flowLayoutPanel1.PerformLayout();
        }

        //Update
        public void CheckBonsControls(BonDisplayData data)
        {

            // Refreshes the rows of an already drawn item from new data. Items are matched by ID,
            // so a new ID is added to _bonList but gets no row here. Colors follow AddControl's
            // rules, except that in-progress items get LightYellow and update the header.
            if (_bonList == null)
                _bonList = new List<BonDisplayData>();

            if (!CheckBonlistIfDataExists(data))
                _bonList.Add(data);


            Color cBack = Color.Gray;
            Color cFore = Color.Black;

            if (data.Status == "O")
            {
                cFore = _einstDisp.COffenV;
                cBack = _einstDisp.COffenH;
            }
            if (data.Status == "F")
            {
                cFore = _einstDisp.CFertigV;
                cBack = _einstDisp.CFertigH;
            }
            if (data.Beilage == "J")
            {
                if (data.Status == "F")
                {
                    cFore = _einstDisp.CFertigV;
                    cBack = _einstDisp.CFertigH;
                }
                else
                {
                    cFore = _einstDisp.COffenV;
                    cBack = _einstDisp.COffenH;
                }
            }
            if (data.Status == "S" || data.Storno)
            {
                cBack = _einstDisp.CStornoH;
                cFore = _einstDisp.CStornoV;
            }

            TimeSpan ts = DateTime.Now - data.DatumVon;
            int minutes = Convert.ToInt32(ts.TotalMinutes);
            if (minutes > _einstDisp.TTimeWait)
            {
                if (!data.Storno)
                {
                    if (data.Status == "F")
                    {
                        cFore = _einstDisp.CFertigV;
                        cBack = _einstDisp.CFertigH;
                    }
                    else
                    {
                        cBack = _einstDisp.CWaitH;
                        cFore = _einstDisp.CWaitV;
                    }
                }
            }

            // This branch also recolors the header, so the last updated item decides its look.
            if (data.Inbearbeitung)
            {
                cBack = Color.LightYellow;
                pnCtrl.BackColor = Color.Yellow;
                btnInProgess.Appearance.ImageBackground = Resources.works_icon;
            }
            else
            {
                pnCtrl.BackColor = Color.LightSkyBlue;
                btnInProgess.Appearance.ImageBackground = Resources.Norton_System_Works_icon;
            }
                

            // To-do green and then Umbuchung white override the age colors, as in AddControl.
            if (data.IsOnToDoListe)
            {
                cBack = Color.GreenYellow;
                cFore = Color.Black;
            }
            if (data.Umbuchung)
            {
                cBack = Color.White;
                cFore = Color.Black;
            }



            foreach (Control panel in flowLayoutPanel1.Controls)
            {
                if (panel is FlowLayoutPanel)
                {
                    foreach (Control ctrl in panel.Controls)
                    {
                        if (ctrl.Tag != null)
                        {


                            // Panel children found inside rows are treated like rows: one tagged
                            // "F" is skipped, and finished ones are hidden when
                            // ReadyBonsSetInvisible is on.
                            if (ctrl is Panel)
                            {
                                if (ctrl.Tag.ToString() == "F")
                                {
                                    continue;
                                }

                                if (ctrl.Tag is BonDisplayData)
                                {
                                    BonDisplayData datax = ctrl.Tag as BonDisplayData;


                                    if (datax.Status == "F" && Variablen.ReadyBonsSetInvisible)
                                    {
                                        this.btnShowInvisBons.Visible = true;
                                        ctrl.Visible = false;
                                    }
                                }
                            }


                            if (ctrl.Tag is BonDisplayData)
                            {
                                BonDisplayData datax = ctrl.Tag as BonDisplayData;


                                // On an ID match the labels are re-linked to the new data object
                                // and retagged. Later clicks and GetColor calls then see the
                                // updated item.
                                if (datax.ID == data.ID)
                                {
                                    if (ctrl is UltraLabel)
                                    {
                                        UltraLabel label = ctrl as UltraLabel;
                                        bool bMenge = false;
                                        if (label.Name == "ME")
                                        {
                                            bMenge = true;
                                            data.labelMe = label;
                                        }
                                        else
                                            data.label = label;


                                        label.Appearance.ForeColor = cFore;
                                        label.Appearance.BackColor = cBack;

                                        string kommentarZn = string.Empty;

                                        // The refreshed quantity shows only Menge, without the
                                        // "n/Menge" form or a price. Example: Menge 3 gives "3".
                                        // Menge 0 with Menge2 ≤ 0 gives an empty quantity and
                                        // indented text.
                                        if (data.Menge2 > 0)
                                        {
                                            if (bMenge)
                                                label.Text = data.Menge.ToString();
                                            else
                                                label.Text = data.ArBez.PadRight(100);
                                        }
                                        else
                                        {
                                            if (data.Menge == 0)
                                            {
                                                if (bMenge)
                                                    label.Text = string.Empty;
                                                else
                                                    label.Text = "          " + kommentarZn + data.ArBez.PadRight(100);
                                            }
                                            else
                                            {
                                                if (bMenge)
                                                    label.Text = data.Menge.ToString();
                                                else
                                                    label.Text = kommentarZn + data.ArBez.PadRight(100);
                                            }
                                        }

                                    }

                                    ctrl.Tag = data;
                                }
                            }
                        }
                    }
                }
            }


        }

        public void CheckIfAllReady()
        {
            // Counts non-comment items that are not "F". Any such item blocks deletion; an empty
            // list counts as ready. When ready, the bon is either flagged for immediate deletion
            // or the delete button is shown.
            int notready = 0;
            foreach (BonDisplayData data in _bonList)
            {
                if (data.Status != "F" && !data.isKommentarArtikel)
                    notready++;
            }

            if (notready > 0)
            {
                deleteThisBon = false;
                btnDelBon.Visible = false;
            }
            else
            {
                if(Variablen.BBonsSofortLoeschen)
                    deleteThisBon = true;
                else
                    btnDelBon.Visible = true;
            }
        }


        public bool CheckBonlistIfDataExists(BonDisplayData data)
        {
            // A linear search by ID, not by reference.
            foreach (BonDisplayData datax in _bonList)
            {
                if (datax.ID == data.ID)
                    return true;
            }

            return false;
        }

        private void panel2_MouseDown(object sender, MouseEventArgs e)
        {
            //Diese Methode ruft die MouseDown-Methode von der Basisklasse  auf
            //und stellt sicher, dass das Event korrekt behandelt wird.
            base.OnMouseDown(e);
        }

        private void ultraButton2_Click_1(object sender, EventArgs e)
        {
            // btnDelBon asks the owner to delete the whole bon, with the full item list.
            OnKasseDispDeleteGesBon(this, new KasseDisplayEvents(_bonList));
        }

        private void btnFertig_Click(object sender, EventArgs e)
        {

            // Shared by btnFertig and btnReady2. With nothing selected, the whole bon is reported
            // ready. Otherwise the selection is completed with comment items and DoNotDeleteBon
            // flags before being reported.
            if (_bonListToPrint.Count > 0)
            {
                List<BonDisplayData> lstAuftreten = new List<BonDisplayData>();
                foreach (BonDisplayData data in _bonList)
                {
                    if (data.Status != "F")
                        lstAuftreten.Add(data);


                }
                // Each open comment item is inserted before the first selected item with its
                // Sortkz. Example: a queue [A(2), B(3)] and comment K(3) gives [A, K, B]. The
                // break right after Insert is needed because enumerating a List after changing it
                // throws.
                foreach (BonDisplayData data in lstAuftreten)
                {
                    if (data.isKommentarArtikel)
                    {
                        int x = 0;
                        foreach (BonDisplayData dataPrint in _bonListToPrint)
                        {
                            if (dataPrint.Sortkz == data.Sortkz)
                            {
                                if (!_bonListToPrint.Contains(data))
                                {
                                    _bonListToPrint.Insert(x, data);
                                    break;
                                }
                            }
                            x++;

                        }
                    }

                }

                // Except yields open items that were not selected, with duplicates removed. It
                // compares with the items' default equality.
                IEnumerable<BonDisplayData> query =
                    lstAuftreten.Except(_bonListToPrint);
                List<BonDisplayData> lstDoNotDeleteBon = new List<BonDisplayData>(); ;
                foreach (BonDisplayData dataNotPrint in query)
                {
                        lstDoNotDeleteBon.Add(dataNotPrint);
                }

                //im _bonListToPrint gibt es nur diese die Gedruck werden.
                //in diese_bonListToPrint prüfen, ob es KommentarArtikel gibt
                //ist die Sortkz bereits im _bonList vorhanden dann DeleteThisBon = true
                //sonst DeleteThisBon = false
                //wird der KommentarArtikel gedruckt und muss bis zum Datenbankabgleich auf dem Display bleiben DeleteThisBon = false

                BonDisplayData bonK = null;
                // A selected comment item is marked DoNotDeleteBon when an unselected item of its
                // Sortkz, other than a Beilage "J" item, remains. Because the insertion above puts
                // a comment item ahead of its group, it is already in bonK when that group's
                // selected items are reached. A partial one then also marks it; for example, Menge
                // 4 with PrintMenge 2 does.
                foreach (BonDisplayData data in _bonListToPrint)
                {
                    if (data.isKommentarArtikel)
                    {
                        bonK = data;
                        //im gesamte Bonnlist gibt es typkz = 3 mit der selben SortKz                    
                        foreach (BonDisplayData dataNotPrint in lstDoNotDeleteBon)
                        {
                            if (bonK != null)
                            {
                                if (bonK.Sortkz == dataNotPrint.Sortkz)
                                {
                                    if (dataNotPrint.Beilage == "J")
                                        continue;
                                    
                                    //gefunden lösche ich nicht das Array, weil es noch nicht fertig ist
                                    bonK.DoNotDeleteBon = true;
                                }
                                else
                                {
                                    if (!dataNotPrint.isKommentarArtikel && dataNotPrint.Sortkz == bonK.Sortkz)
                                        bonK.DoNotDeleteBon = false;

                                }
                            }
                        }

                    }
                    else
                    {
                        if (bonK != null)
                        {
                            if (bonK.Sortkz == data.Sortkz)
                            {
                                if (data.PrintMenge == data.Menge)
                                {
                                    //kann gelöscht werden!
                                }
                                else
                                {
                                    bonK.DoNotDeleteBon = true;
                                }
                            }
                        }
                    }
                    
                }

                // The queue is sent in its built order, with comment items ahead of their group.
                OnKasseDispBonsReady(this, new KasseDisplayEvents(_bonListToPrint));

            }
            else
            {
                OnKasseDispBonsReady(this, new KasseDisplayEvents(_bonList));
            }
        }

        /// <summary>
        /// Like the other On... methods below, this raises the event only when someone subscribed,
        /// so an unsubscribed event is silently ignored.
        /// </summary>
        internal void OnKasseDispDeleteGesBon(object o, KasseDisplayEvents e)
        {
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

        internal void OnKasseDisplayRefresh(object o, KasseDisplayEvents e)
        {
            if (KasseDisplayRefresh != null)
            {
                KasseDisplayRefresh(o, e);
            }
        }

        internal void OnKasseDisplayUpdateProgress(object o, KasseDisplayEvents e)
        {
            if (KasseDisplayUpdateProgress != null)
            {
                KasseDisplayUpdateProgress(o, e);
            }
        }

        internal void OnKasseShowArtikeKumuliert(object o, KasseDisplayEvents e)
        {
            if (KasseShowArtikeKumuliert != null)
            {
                KasseShowArtikeKumuliert(o, e);
            }
        }

        private void tmBon_Tick(object sender, EventArgs e)
        {
            // Runs each second while the first item is new. Once its rounded age exceeds
            // NeueBonsDuration, the status is persisted and the timer stopped. Until then the
            // header alternates between LightYellow and LightSkyBlue; for example, with a duration
            // of 5 it blinks until about 5.5 minutes.
            if (_einstDisp.NeueBonsgraf && _firstBon.NewBon)
            {
                TimeSpan ts = DateTime.Now - _firstBon.DatumVon;
                int minutes = Convert.ToInt32(ts.TotalMinutes);
                if (minutes > _einstDisp.NeueBonsDuration)
                {
                    _insertBons.UpdateBonNewBonStatus(_firstBon, istablesorted);
                    tmBon.Enabled = false;
                    pnCtrl.BackColor = Color.LightSkyBlue;
                    this.btnNewBon.Visible = false;
                }
                else
                {
                    pnCtrl.BackColor = pnCtrl.BackColor == Color.LightYellow ? Color.LightSkyBlue : Color.LightYellow;
                }


            }

        }

        private void panel2_MouseClick(object sender, MouseEventArgs e)
        {
            // A click on the header acknowledges a new bon at once, doing the same as the timer's
            // final step.
            if (_einstDisp.NeueBonsgraf && _firstBon.NewBon)
            {
                tmBon.Enabled = false;
                pnCtrl.BackColor = Color.LightSkyBlue;
                _insertBons.UpdateBonNewBonStatus(_firstBon, istablesorted);
                this.btnNewBon.Visible = false;

            }


        }

        private void btnNewBon_Click(object sender, EventArgs e)
        {
            // Clicking the NEU button acknowledges the bon just like a header click.
            if (_einstDisp.NeueBonsgraf && _firstBon.NewBon)
            {
                tmBon.Enabled = false;
                pnCtrl.BackColor = Color.LightSkyBlue;
                _insertBons.UpdateBonNewBonStatus(_firstBon, istablesorted);
                this.btnNewBon.Visible = false;
              
            }
        }

        private void btnShowInvisBons_Click(object sender, EventArgs e)
        {
            // The Tag stores the toggle state, and the designer starts it at "S". The first click
            // shows hidden rows and turns the button red; the next click hides finished rows
            // again.
            if (btnShowInvisBons.Tag.ToString() == "S")
            {
                btnShowInvisBons.Tag = "I";
                btnShowInvisBons.Appearance.BackColor = Color.Red;
                ShowInvisibleBons(true);
            }
            else
            {
                btnShowInvisBons.Tag = "S";
                btnShowInvisBons.Appearance.BackColor = Color.LightGreen;
                ShowInvisibleBons(false);
            }
        }

        private void btnInProgess_Click(object sender, EventArgs e)
        {
            // When accumulated display is enabled, this button switches ClickLabel's mode and the
            // header color. Otherwise it reports the bon's items, if there are any, through
            // KasseDisplayUpdateProgress.
            if (Variablen.ShowOneArtikelKumuliert)
            {

                showArtikelKumuliert = !showArtikelKumuliert;
                if (showArtikelKumuliert)
                {
                    pnCtrl.BackColor = Color.Yellow;
                    btnInProgess.Appearance.ImageBackground = Resources.works_icon;
                }
                else
                {
                    pnCtrl.BackColor = Color.LightSkyBlue;
                    btnInProgess.Appearance.ImageBackground = Resources.Norton_System_Works_icon;
                }
            }
            else
            {
                if (_bonList.Count > 0)
                    OnKasseDisplayUpdateProgress(sender, new KasseDisplayEvents(_bonList));
                
            }
        }

        private void lblZeit_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Owns tmBon, so disposing the control also disposes the timer.
        /// </summary>
        private IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the fixed layout. flowLayoutPanel1 stacks top-down without wrapping, with pnCtrl
        /// and pnCtrl2 first so item rows follow them. pnCtrl2 is tagged "F" so the row scans skip
        /// it, and btnShowInvisBons is tagged "S" for its toggle. tmBon ticks every 1000 ms.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.pnCtrl = new Panel();
            this.btnInProgess = new UltraButton();
            this.btnShowInvisBons = new UltraButton();
            this.btnNewBon = new UltraButton();
            this.btnFertig = new UltraButton();
            this.lblTgBez = new UltraLabel();
            this.btnChangeBon = new UltraButton();
            this.btnDelBon = new UltraButton();
            this.btnMessage = new UltraButton();
            this.lblBediener = new UltraLabel();
            this.lblBon = new UltraLabel();
            this.lblZeit = new UltraLabel();
            this.lblTisch = new UltraLabel();
            this.lblZimmer = new UltraLabel();
            this.pnCtrl2 = new Panel();
            this.lblZeit2 = new UltraLabel();
            this.btnReady2 = new UltraButton();
            this.tmBon = new Timer(this.components);
            this.flowLayoutPanel1.SuspendLayout();
            this.pnCtrl.SuspendLayout();
            this.pnCtrl2.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.BackColor = Color.LightGray;
            this.flowLayoutPanel1.BorderStyle = BorderStyle.FixedSingle;
            this.flowLayoutPanel1.Controls.Add(this.pnCtrl);
            this.flowLayoutPanel1.Controls.Add(this.pnCtrl2);
            this.flowLayoutPanel1.Dock = DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new Size(322, 149);
            this.flowLayoutPanel1.TabIndex = 0;
            this.flowLayoutPanel1.WrapContents = false;
            // 
            // pnCtrl
            // 
            this.pnCtrl.AutoSize = true;
            this.pnCtrl.BackColor = Color.LightSkyBlue;
            this.pnCtrl.Controls.Add(this.btnInProgess);
            this.pnCtrl.Controls.Add(this.btnShowInvisBons);
            this.pnCtrl.Controls.Add(this.btnNewBon);
            this.pnCtrl.Controls.Add(this.btnFertig);
            this.pnCtrl.Controls.Add(this.lblTgBez);
            this.pnCtrl.Controls.Add(this.btnChangeBon);
            this.pnCtrl.Controls.Add(this.btnDelBon);
            this.pnCtrl.Controls.Add(this.btnMessage);
            this.pnCtrl.Controls.Add(this.lblBediener);
            this.pnCtrl.Controls.Add(this.lblBon);
            this.pnCtrl.Controls.Add(this.lblZeit);
            this.pnCtrl.Controls.Add(this.lblTisch);
            this.pnCtrl.Controls.Add(this.lblZimmer);
            this.pnCtrl.Dock = DockStyle.Top;
            this.pnCtrl.Location = new Point(3, 3);
            this.pnCtrl.Name = "pnCtrl";
            this.pnCtrl.Size = new Size(314, 97);
            this.pnCtrl.TabIndex = 3;
            this.pnCtrl.MouseClick += new MouseEventHandler(this.panel2_MouseClick);
            this.pnCtrl.MouseDown += new MouseEventHandler(this.panel2_MouseDown);
            // 
            // btnInProgess
            // 
            appearance1.BackColor = Color.FromArgb(128, 64, 64);
            appearance1.BackColor2 = Color.FromArgb(255, 255, 128);
            appearance1.BackColorAlpha = Alpha.Transparent;
            appearance1.BackGradientStyle = GradientStyle.Vertical;
            appearance1.ImageBackground = Resources.Norton_System_Works_icon;
            appearance1.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnInProgess.Appearance = appearance1;
            this.btnInProgess.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnInProgess.ImageTransparentColor = Color.White;
            this.btnInProgess.Location = new Point(90, 62);
            this.btnInProgess.Name = "btnInProgess";
            this.btnInProgess.Size = new Size(39, 32);
            this.btnInProgess.TabIndex = 12;
            this.btnInProgess.UseOsThemes = DefaultableBoolean.False;
            this.btnInProgess.Click += new EventHandler(this.btnInProgess_Click);
            // 
            // btnShowInvisBons
            // 
            appearance2.BackColor = Color.GreenYellow;
            appearance2.BackColor2 = Color.Yellow;
            appearance2.BackGradientStyle = GradientStyle.None;
            appearance2.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnShowInvisBons.Appearance = appearance2;
            this.btnShowInvisBons.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnShowInvisBons.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.btnShowInvisBons.ImageTransparentColor = Color.White;
            this.btnShowInvisBons.Location = new Point(163, 62);
            this.btnShowInvisBons.Name = "btnShowInvisBons";
            this.btnShowInvisBons.Size = new Size(93, 32);
            this.btnShowInvisBons.TabIndex = 11;
            this.btnShowInvisBons.Tag = "S";
            this.btnShowInvisBons.Text = "Zeige Bons";
            this.btnShowInvisBons.UseOsThemes = DefaultableBoolean.False;
            this.btnShowInvisBons.Visible = false;
            this.btnShowInvisBons.Click += new EventHandler(this.btnShowInvisBons_Click);
            // 
            // btnNewBon
            // 
            appearance3.BackColor = Color.GreenYellow;
            appearance3.BackColor2 = Color.Yellow;
            appearance3.BackGradientStyle = GradientStyle.None;
            appearance3.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnNewBon.Appearance = appearance3;
            this.btnNewBon.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnNewBon.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.btnNewBon.ImageTransparentColor = Color.White;
            this.btnNewBon.Location = new Point(172, 62);
            this.btnNewBon.Name = "btnNewBon";
            this.btnNewBon.Size = new Size(82, 32);
            this.btnNewBon.TabIndex = 9;
            this.btnNewBon.Text = "NEU";
            this.btnNewBon.UseOsThemes = DefaultableBoolean.False;
            this.btnNewBon.Visible = false;
            this.btnNewBon.Click += new EventHandler(this.btnNewBon_Click);
            // 
            // btnFertig
            // 
            appearance4.BackColor = Color.Red;
            appearance4.BackColor2 = Color.Yellow;
            appearance4.BackGradientStyle = GradientStyle.Vertical;
            appearance4.ImageBackground = Resources.ok;
            appearance4.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnFertig.Appearance = appearance4;
            this.btnFertig.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnFertig.ImageTransparentColor = Color.White;
            this.btnFertig.Location = new Point(272, 62);
            this.btnFertig.Name = "btnFertig";
            this.btnFertig.Size = new Size(39, 32);
            this.btnFertig.TabIndex = 4;
            this.btnFertig.UseOsThemes = DefaultableBoolean.False;
            this.btnFertig.Click += new EventHandler(this.btnFertig_Click);
            // 
            // lblTgBez
            // 
            this.lblTgBez.AutoSize = true;
            this.lblTgBez.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblTgBez.Location = new Point(148, 36);
            this.lblTgBez.Name = "lblTgBez";
            this.lblTgBez.Size = new Size(157, 24);
            this.lblTgBez.TabIndex = 8;
            this.lblTgBez.Text = "Tischgruppenbez";
            this.lblTgBez.Visible = false;
            // 
            // btnChangeBon
            // 
            appearance5.BackColor = Color.FromArgb(128, 64, 64);
            appearance5.BackColor2 = Color.FromArgb(255, 255, 128);
            appearance5.BackColorAlpha = Alpha.Transparent;
            appearance5.BackGradientStyle = GradientStyle.Vertical;
            appearance5.ImageBackground = Resources.applications_alternate;
            appearance5.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnChangeBon.Appearance = appearance5;
            this.btnChangeBon.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnChangeBon.ImageTransparentColor = Color.White;
            this.btnChangeBon.Location = new Point(45, 62);
            this.btnChangeBon.Name = "btnChangeBon";
            this.btnChangeBon.Size = new Size(39, 32);
            this.btnChangeBon.TabIndex = 7;
            this.btnChangeBon.UseOsThemes = DefaultableBoolean.False;
            this.btnChangeBon.Click += new EventHandler(this.ultraButton2_Click);
            // 
            // btnDelBon
            // 
            appearance6.BackColor = Color.FromArgb(192, 192, 255);
            appearance6.BackColor2 = Color.FromArgb(255, 255, 192);
            appearance6.BackGradientStyle = GradientStyle.Vertical;
            appearance6.ImageBackground = Resources.cancel;
            appearance6.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnDelBon.Appearance = appearance6;
            this.btnDelBon.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnDelBon.ImageTransparentColor = Color.White;
            this.btnDelBon.Location = new Point(272, 3);
            this.btnDelBon.Name = "btnDelBon";
            this.btnDelBon.Size = new Size(39, 32);
            this.btnDelBon.TabIndex = 6;
            this.btnDelBon.UseOsThemes = DefaultableBoolean.False;
            this.btnDelBon.Click += new EventHandler(this.ultraButton2_Click_1);
            // 
            // btnMessage
            // 
            appearance7.BackColor = Color.FromArgb(128, 64, 64);
            appearance7.BackColor2 = Color.FromArgb(255, 255, 128);
            appearance7.BackColorAlpha = Alpha.Transparent;
            appearance7.BackGradientStyle = GradientStyle.Vertical;
            appearance7.ImageBackground = Resources.email_open;
            appearance7.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnMessage.Appearance = appearance7;
            this.btnMessage.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnMessage.ImageTransparentColor = Color.White;
            this.btnMessage.Location = new Point(0, 62);
            this.btnMessage.Name = "btnMessage";
            this.btnMessage.Size = new Size(39, 32);
            this.btnMessage.TabIndex = 5;
            this.btnMessage.UseOsThemes = DefaultableBoolean.False;
            this.btnMessage.Click += new EventHandler(this.btnMessage_Click_1);
            // 
            // lblBediener
            // 
            this.lblBediener.AutoSize = true;
            this.lblBediener.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblBediener.Location = new Point(0, 36);
            this.lblBediener.Name = "lblBediener";
            this.lblBediener.Size = new Size(85, 24);
            this.lblBediener.TabIndex = 3;
            this.lblBediener.Text = "Bediener";
            // 
            // lblBon
            // 
            this.lblBon.AutoSize = true;
            this.lblBon.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblBon.Location = new Point(111, 9);
            this.lblBon.Name = "lblBon";
            this.lblBon.Size = new Size(35, 21);
            this.lblBon.TabIndex = 2;
            this.lblBon.Text = "Bon";
            // 
            // lblZeit
            // 
            this.lblZeit.AutoSize = true;
            this.lblZeit.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblZeit.Location = new Point(184, 6);
            this.lblZeit.Name = "lblZeit";
            this.lblZeit.Size = new Size(41, 24);
            this.lblZeit.TabIndex = 1;
            this.lblZeit.Text = "Zeit";
            this.lblZeit.Click += new EventHandler(this.lblZeit_Click);
            // 
            // lblTisch
            // 
            this.lblTisch.AutoSize = true;
            this.lblTisch.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblTisch.Location = new Point(2, 6);
            this.lblTisch.Name = "lblTisch";
            this.lblTisch.Size = new Size(54, 24);
            this.lblTisch.TabIndex = 0;
            this.lblTisch.Text = "Tisch";
            // 
            // lblZimmer
            // 
            this.lblZimmer.AutoSize = true;
            this.lblZimmer.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblZimmer.Location = new Point(172, 66);
            this.lblZimmer.Name = "lblZimmer";
            this.lblZimmer.Size = new Size(76, 24);
            this.lblZimmer.TabIndex = 10;
            this.lblZimmer.Text = "Zimmer";
            // 
            // pnCtrl2
            // 
            this.pnCtrl2.Controls.Add(this.lblZeit2);
            this.pnCtrl2.Controls.Add(this.btnReady2);
            this.pnCtrl2.Location = new Point(3, 106);
            this.pnCtrl2.Name = "pnCtrl2";
            this.pnCtrl2.Size = new Size(311, 32);
            this.pnCtrl2.TabIndex = 6;
            this.pnCtrl2.Tag = "F";
            // 
            // lblZeit2
            // 
            this.lblZeit2.AutoSize = true;
            this.lblZeit2.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblZeit2.Location = new Point(49, 3);
            this.lblZeit2.Name = "lblZeit2";
            this.lblZeit2.Size = new Size(41, 24);
            this.lblZeit2.TabIndex = 6;
            this.lblZeit2.Text = "Zeit";
            // 
            // btnReady2
            // 
            appearance8.BackColor = Color.Red;
            appearance8.BackColor2 = Color.Yellow;
            appearance8.BackGradientStyle = GradientStyle.Vertical;
            appearance8.ImageBackground = Resources.ok;
            appearance8.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
            this.btnReady2.Appearance = appearance8;
            this.btnReady2.ButtonStyle = UIElementButtonStyle.Office2010Button;
            this.btnReady2.ImageTransparentColor = Color.White;
            this.btnReady2.Location = new Point(262, 0);
            this.btnReady2.Name = "btnReady2";
            this.btnReady2.Size = new Size(42, 30);
            this.btnReady2.TabIndex = 5;
            this.btnReady2.UseOsThemes = DefaultableBoolean.False;
            this.btnReady2.Click += new EventHandler(this.btnFertig_Click);
            // 
            // tmBon
            // 
            this.tmBon.Interval = 1000;
            this.tmBon.Tick += new EventHandler(this.tmBon_Tick);
            // 
            // BonCtrl2
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.AutoSize = true;
            this.BackColor = Color.LightGreen;
            this.BorderStyle = BorderStyle.FixedSingle;
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "BonCtrl2";
            this.Size = new Size(322, 149);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.pnCtrl.ResumeLayout(false);
            this.pnCtrl.PerformLayout();
            this.pnCtrl2.ResumeLayout(false);
            this.pnCtrl2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Its first two children are the header panels; every item row or picture is appended
        /// after them.
        /// </summary>
        private FlowLayoutPanel flowLayoutPanel1;
        private Panel pnCtrl;
        private UltraButton btnChangeBon;
        private UltraButton btnDelBon;
        private UltraButton btnMessage;
        private UltraButton btnFertig;
        private UltraLabel lblBediener;
        private UltraLabel lblBon;
        private UltraLabel lblZeit;
        private UltraLabel lblTisch;
        private UltraLabel lblTgBez;
        private Timer tmBon;
        private UltraButton btnNewBon;
        private UltraButton btnReady2;
        private Panel pnCtrl2;
        private UltraLabel lblZeit2;
        private UltraLabel lblZimmer;
        /// <summary>
        /// Hidden until a finished row is hidden. Its Tag holds "S" or "I" for the show/hide
        /// toggle.
        /// </summary>
        private UltraButton btnShowInvisBons;
        private UltraButton btnInProgess;

    }
}
