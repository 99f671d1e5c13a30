/*
 * Shows one bon as a user control: a header with table, time, waiter and bon number, and below it
 * one row per ordered item, either a pair of labels for amount and name or a picture of a
 * side-dish file. The data constructor fills the header and creates the lists; AddControl appends
 * rows, and CheckBonsControls later refreshes existing rows, matched by item ID. AddControl,
 * CheckBonsControls and GetColor share one order of colour rules in which later checks win.
 * Clicking a row marks it GreenYellow and records a partial or full amount per item ID in the
 * static Variablen.DicPrintMenge, so AddLabel can restore the marks when rows are rebuilt. Header
 * buttons and the one-second timer raise this control's events or call the injected data objects
 * to change bon numbers or clear the new-bon flag.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Pelrivex.Kasse.Display.Classes;
using Reservierung;
using Pelrivex.Kasse.Display.Forms;

namespace Pelrivex.Kasse.Display.ControlsBon
{
    public partial class BonCtrl3 : System.Windows.Forms.UserControl
    {

        #region internal Events
        /// <summary>
        /// Raised only through OnKasseDisplayBonEvent; the other events below are likewise raised
        /// through their matching On… methods, which do nothing when no handler is attached.
        /// </summary>
        internal event KasseDisplayEventHandler KasseDisplayBonEvent;
        internal event KasseDisplayEventHandler KasseDispDoubleClick;

        internal event KasseDisplayEventHandler KasseDispDeleteGesBon;

        internal event KasseDisplayEventHandler KasseDisplayBonsReady;

        internal event KasseDisplayEventHandler KasseDisplayRefresh;

        #endregion

        #region internal objects
        /// <summary>
        /// Colour, font and timing settings; GetColor, AddControl, AddLabel and the timer read them
        /// without a null check, so they need the data constructor to have run.
        /// </summary>
        BonDisplayEinst _einstDisp = null;
        /// <summary>
        /// Item passed to the data constructor; the new-bon timer and the acknowledge handlers read
        /// its NewBon flag and DatumVon and pass it to UpdateBonNewBonStatus.
        /// </summary>
        BonDisplayData _firstBon = null;
        ReservationData _rData = null;
        /// <summary>
        /// Query object used to open the bon-number dialog, look up comment articles and load the
        /// waiter list for messages.
        /// </summary>
        GetDisplayBonsPvsw _getbons = null;
        /// <summary>
        /// Write object used to move items to another bon number, to delete comment articles and to
        /// store the new-bon status.
        /// </summary>
        InsertUpdateDisplayBonsPvsw _insertBons = null;
        #endregion
        #region fields

        /// <summary>
        /// Every item shown on this bon, in the order it was added; it is passed whole in every
        /// event this control raises.
        /// </summary>
        List<BonDisplayData> bonList = null;
        /// <summary>
        /// Collects items that AddControl receives with Umbuchung set; only the data constructor
        /// creates it, so AddControl needs that constructor.
        /// </summary>
        List<BonDisplayData> bonListUmuchungen = null;


        /// <summary>
        /// Passed unchanged to UpdateBonNewBonStatus whenever the new-bon flag is cleared.
        /// </summary>
        private bool istablesorted = false;

        #endregion

        #region properties
        internal List<BonDisplayData> BonList
        {
            get { return bonList; }
            set { bonList = value; }
        }

        internal List<BonDisplayData> BonListUmuchungen
        {
            get { return bonListUmuchungen; }
            set { bonListUmuchungen = value; }
        }

        /// <summary>
        /// Set only by CheckIfAllReady, to true when every non-comment item is finished and
        /// Variablen.BBonsSofortLoeschen is on.
        /// </summary>
        public bool DeleteThisBon
        {
            get { return deleteThisBon; }
            set { deleteThisBon = value; }
        }
        private bool deleteThisBon = false;




        /// <summary>
        /// Bon2 values of added items that are greater than zero; List.Add keeps duplicates, so the
        /// same value can appear once per item.
        /// </summary>
        public List<decimal> LstBon2
        {
            get { return _lstBon2; }
            set { _lstBon2 = value; }
        }
        List<decimal> _lstBon2;


        public int Tischnummer
        {
            get { return _tischnummer; }
            set { _tischnummer = value; }
        }
        private int _tischnummer = 0;
        /// <summary>
        /// Read-only from outside; the data constructor copies it from BonNr, and the bon-number
        /// change handler uses it as the old number.
        /// </summary>
        public decimal Bonnummer
        {
            get { return _bonnummer; }
        }

        private decimal _bonnummer;

        #endregion


        #region Constructor
        /// <summary>
        /// Builds only the designer controls; without the data constructor the settings, the lists
        /// other than bonList and the query objects stay null.
        /// </summary>
        public BonCtrl3()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Sets up the header from the first item and stores the settings and data objects that
        /// later calls rely on; the lists start empty, so rows are added afterwards through
        /// AddControl.
        /// </summary>
        internal BonCtrl3(BonDisplayData data, BonDisplayEinst einstDisp, 
            GetDisplayBonsPvsw getbons, InsertUpdateDisplayBonsPvsw insertBon, bool tablesorted) : this()
        {
            istablesorted = tablesorted;

            _firstBon = data;
            _getbons = getbons;
            _insertBons = insertBon;

            if (bonList == null) bonList = new List<BonDisplayData>();
            if (bonListUmuchungen == null) bonListUmuchungen = new List<BonDisplayData>();
            _lstBon2 = new List<decimal>(); 
             
            _einstDisp = einstDisp;

            Color cback = Color.Gray;
            Color cfore = Color.Black;
            if (data.Status == "O")
            {
                cfore = einstDisp.COffenV;
                cback = einstDisp.COffenH;
            }
            if (data.Status == "F")
            {
                cfore = einstDisp.CFertigV;
                cback = einstDisp.CFertigH;
            }

            if (data.Beilage == "J")
            {
                if (data.Status == "F")
                {
                    cfore = einstDisp.CFertigV;
                    cback = einstDisp.CFertigH;
                }
                else
                {
                    cfore = einstDisp.COffenV;
                    cback = einstDisp.COffenH;
                }
            }

            if (data.Status == "S")
            {
                cback = einstDisp.CStornoH;
                cfore = einstDisp.CStornoV;
            }
           
            TimeSpan span = DateTime.Now - data.DatumVon;
            int timeSpan = Convert.ToInt32(span.TotalMinutes);

            
            // With the new-bon graphic enabled, a new item shows the NEU button and starts the
            // one-second blink timer; otherwise both are stopped and hidden.
            if (einstDisp.NeueBonsgraf && data.NewBon)
            {
                btnNewBon.Visible = true;
                tmBon.Start();
                tmBon.Enabled = true;
            }
            else
            {
                tmBon.Stop();
                tmBon.Enabled = false;
                btnNewBon.Visible = false;
            }

            if (timeSpan > einstDisp.TTimeWait)
            {
                if (data.Status == "F")
                {
                    cfore = einstDisp.CFertigV;
                    cback = einstDisp.CFertigH;
                }
                else
                {
                    cback = einstDisp.CWaitH;
                    cfore = einstDisp.CWaitV;
                }
            }

            if (data.Umbuchung)
            {
                cback = Color.White;
                cfore = Color.Black;
            }


            this.lblZeit.Text = "Zeit: " + data.DatumVon.ToShortTimeString();

            // The decision uses the decimal's text form, so its scale matters: 12.00 gives "Bon:
            // 12" in black, while 12.5 stays "Bon: 12.5" in red, and so does a plain 12 because
            // its text has no ",00" or ".00".
            String sBon = data.BonNr.ToString();
            if (sBon.Contains(",00") || sBon.Contains(".00"))
            {
                this.lblBon.Appearance.ForeColor = System.Drawing.Color.Black;
                this.lblBon.Text = "Bon: " + Convert.ToInt32(data.BonNr).ToString();
            }
            else
            {
                this.lblBon.Text = "Bon: " + data.BonNr.ToString();
                this.lblBon.Appearance.ForeColor = System.Drawing.Color.Red;
            }


            this.lblBediener.Text = "Bd: " + data.KellnerBez;

            // The table-group name is shown in red only when the global switch is on.
            if (Variablen.BTischgruppenBez)
            {
                lblTgBez.Appearance.ForeColor = System.Drawing.Color.Red;
                lblTgBez.Visible = true;
                lblTgBez.Text = data.Tischgruppenbez;
            }
            else lblTgBez.Visible = false;

            // When bons are deleted at once, the delete button stays hidden here; CheckIfAllReady
            // decides again later.
            if (Variablen.BBonsSofortLoeschen) btnDelBon.Visible = false;
            else btnDelBon.Visible = true;

            // For bon number 0 the table label keeps its designer text; the comma flag chooses
            // between the two table strings.
            if (data.BonNr != 0)
            {
                if (data.IsKommaTisch) this.lblTisch.Text = "Tisch: " + data.sTisch;
                else this.lblTisch.Text = "Tisch: " + data.sTischOhneKomma;
            }
            _tischnummer = data.Tisch;
            _bonnummer = data.BonNr;
        }

        /// <summary>
        /// Returns the row colours for an item using the rules AddControl also applies, minus the
        /// to-do and second Umbuchung steps; ClickLabel and CheckControlsSetMengeSortkz use it to
        /// undo a GreenYellow mark.
        /// </summary>
        public ControlColor GetColor(BonDisplayData data)
        {
            Color cBack = Color.Gray;
            Color cFore = Color.Black;

            // If anything throws, the catch returns the colours set up to that point, falling back
            // to grey on black.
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


                // Cancelled items get the storno colours whether the status is S or only the
                // Storno flag is set.
                if (data.Status == "S" || data.Storno)
                {
                    cBack = _einstDisp.CStornoH;
                    cFore = _einstDisp.CStornoV;

                }

                // Rebooked items turn white, but here the waiting check below runs afterwards and
                // can override that.
                if (data.Umbuchung)
                {
                    cBack = Color.White;
                    cFore = Color.Black;
                }

                
                // Age in whole minutes, rounded to the nearest; with TTimeWait 15, an open item 20
                // minutes old gets the wait colours and a finished one keeps the finished colours.
                TimeSpan span = DateTime.Now - data.DatumVon;
                int timeSpan = Convert.ToInt32(span.TotalMinutes);

                if (timeSpan > _einstDisp.TTimeWait)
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
        /// Appends one item to the lists and adds its row as labels or as a picture, coloured by
        /// the same precedence as GetColor, with to-do and Umbuchung checked last.
        /// </summary>
        public void AddControl(EnumControls enumCtrl, BonDisplayData data)
        {
            // _lstBon2, bonListUmuchungen and _einstDisp are set only by the data constructor, so
            // this method expects that constructor to have been used.
            if (bonList == null) bonList = new List<BonDisplayData>();
            bonList.Add(data);
            if (data.Bon2 > 0) _lstBon2.Add(data.Bon2);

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

            TimeSpan span = DateTime.Now - data.DatumVon;
            int timeSpan = Convert.ToInt32(span.TotalMinutes);


            if (timeSpan > _einstDisp.TTimeWait)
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

            // To-do items are forced to GreenYellow, the same colour ClickLabel uses for a marked
            // row.
            if (data.IsOnToDoListe)
            {
                cBack = Color.GreenYellow;
                cFore = Color.Black;
            }

            // Applied again after the waiting check, so a rebooked item ends up white whatever its
            // age or to-do state.
            if (data.Umbuchung)
            {
                cBack = Color.White;
                cFore = Color.Black;
                bonListUmuchungen.Add(data);
            }

            // Values of EnumControls other than Label and PictureBox add the item to the lists but
            // create no row.
            switch (enumCtrl)
            {
                case EnumControls.Label:
                    AddLabel(data, cBack, cFore);
                    break;
                case EnumControls.PictureBox:
                    AddPictureBox(data,cBack, cFore);
                    break;
                default:
                    break;
            }

            // Checked for every added item, so the last item added decides whether the NEU button
            // and blink timer stay active.
            if (_einstDisp.NeueBonsgraf && data.NewBon)
            {
                btnNewBon.Visible = true;
                tmBon.Start();
                tmBon.Enabled = true;
            }
            else
            {
                tmBon.Stop();
                tmBon.Enabled = false;
                btnNewBon.Visible = false;
            }


        }
        #endregion

        #region methods
        /// <summary>
        /// Builds one row: a FlowLayoutPanel holding the 50-pixel amount label named "ME" and a
        /// name label filling the rest of the width, each tagged with the item and linked back
        /// through data.label and data.labelMe.
        /// </summary>
        private void AddLabel(BonDisplayData data,Color cBack, Color cFore)
        {
            try
            {
                Infragistics.Win.Misc.UltraLabel lbl = new Infragistics.Win.Misc.UltraLabel();
                lbl.Margin = new Padding(0);

                Infragistics.Win.Misc.UltraLabel labelMe = new Infragistics.Win.Misc.UltraLabel();
                labelMe.Name = "ME";
                labelMe.Margin = new Padding(0);

                // The row is 3 pixels narrower than the item panel and 25 high; the name label
                // gets that width minus 50, so with the designer width of 316 it is 263 wide.
                FlowLayoutPanel pnl = new FlowLayoutPanel();
                pnl.FlowDirection = FlowDirection.LeftToRight;
                pnl.Size = new System.Drawing.Size(flowLayoutPanel1.Size.Width - 3, 25);
                pnl.BorderStyle = BorderStyle.None;
                pnl.Margin = new Padding(1);
                
                // The row panel and both labels carry the item in Tag; CheckControlsSetMenge and
                // CheckBonsControls find rows by reading these tags.
                pnl.Tag = data;

                
                lbl.WrapText = true;
                int leftsize = 50;
                labelMe.Size = new System.Drawing.Size(leftsize, 25);
                lbl.Size = new System.Drawing.Size(flowLayoutPanel1.Size.Width - 3 - leftsize, 25);



                // A stored mark for this item ID restores its printed amount, so a rebuilt bon
                // still shows an earlier partial selection; without an entry the amount is reset
                // to 0.
                if (Variablen.DicPrintMenge.ContainsKey(data.ID))
                {
                    data.PrintMenge = Variablen.DicPrintMenge[data.ID].Printmenge;
                    labelMe.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    labelMe.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;

                    lbl.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    lbl.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;
                }
                else data.PrintMenge = 0;

                // Text rules: with Menge2 above zero or a non-zero Menge, the amount shows
                // PrintMenge/Menge when part is marked (for example "2/5"), else Menge alone; a
                // Menge of 0 leaves the amount empty and indents the name by ten spaces.
                if (data.Menge2 > 0)
                {
                    lbl.Text = data.ArBez.PadRight(100);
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
                        lbl.Text = "          " + data.ArBez.PadRight(100);
                        labelMe.Text = string.Empty;
                    }
                    else
                    {
                        lbl.Text = data.ArBez.PadRight(100);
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

                // The colours passed in are applied first and then overwritten by any stored mark
                // colours below, so a stored mark wins.
                lbl.Font = _einstDisp.DispFont;
                lbl.Appearance.ForeColor = cFore;
                lbl.Appearance.BackColor = cBack;

                labelMe.Font = _einstDisp.DispFont;
                labelMe.Appearance.ForeColor = cFore;
                labelMe.Appearance.BackColor = cBack;

                if (Variablen.DicPrintMenge.ContainsKey(data.ID))
                {
                    labelMe.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    labelMe.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;

                    lbl.Appearance.BackColor = Variablen.DicPrintMenge[data.ID].BackColor;
                    lbl.Appearance.ForeColor = Variablen.DicPrintMenge[data.ID].ForeColor;

                }

                lbl.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;
                labelMe.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid;


                // Combined bons are shown struck through with an inset border; ClickLabel toggles
                // only their highlight and changes no amount for them.
                if (data.IsCombiBon)
                {
                    lbl.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.InsetSoft;
                    labelMe.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.InsetSoft;
                    Font font = new System.Drawing.Font(_einstDisp.DispFont, FontStyle.Strikeout);
                    labelMe.Font = font;
                    lbl.Font = font;
                }

                // Both labels share one click handler; ClickLabel tells them apart by the name
                // "ME".
                lbl.Click += new EventHandler(label_Click);
                labelMe.Click += new EventHandler(label_Click);
                
                lbl.Tag = data;
                labelMe.Tag = data;

                pnl.Controls.Add(labelMe);
                pnl.Controls.Add(lbl);
                pnl.WrapContents = false;
                data.label = lbl;
                data.labelMe = labelMe;
                flowLayoutPanel1.Controls.Add(pnl);

            }
            catch (Exception e)
            {
                // On any failure the row is replaced by a wrapped label with the exception
                // message, and adding further items goes on.
                Infragistics.Win.Misc.UltraLabel lbl = new Infragistics.Win.Misc.UltraLabel();
                lbl.WrapText = true;
                lbl.Text = "Fehler: " + e.Message;
                lbl.Font = _einstDisp.DispFont;
                flowLayoutPanel1.Controls.Add(lbl);
            }
        }
        /// <summary>
        /// Shows an item's side-dish image as a row in the item panel; a missing file gives a text
        /// label instead.
        /// </summary>
        private void AddPictureBox(BonDisplayData data, Color cBlack, Color CFore)
        {
            try
            {
                PictureBox pic = new PictureBox();
                pic.Tag = data;


                // The image keeps its own height, and the box is 10 pixels narrower than the item
                // panel with the image centred in it.
                if (System.IO.File.Exists(data.FilenameBeilage))
                {
                    System.Drawing.Image img = System.Drawing.Image.FromFile(data.FilenameBeilage);

                    pic.Size = new System.Drawing.Size(flowLayoutPanel1.Size.Width - 10, img.Height);
                    pic.BackgroundImageLayout = ImageLayout.Center;
                    pic.BackgroundImage = img;
                    pic.Click += new EventHandler(pic_Click);

                    flowLayoutPanel1.Controls.Add(pic);
                }
                else
                {
                    Infragistics.Win.Misc.UltraLabel lbl = new Infragistics.Win.Misc.UltraLabel();
                    lbl.WrapText = true;
                    lbl.Text = "Beilage File nicht vorhanden";
                    lbl.Font = _einstDisp.DispFont;
                    flowLayoutPanel1.Controls.Add(lbl);
                }
                
            }
            catch (Exception e)
            {

                // After the error label is added the exception is rethrown, so it reaches
                // AddControl's caller.
                Infragistics.Win.Misc.UltraLabel lbl = new Infragistics.Win.Misc.UltraLabel();
                lbl.WrapText = true;
                lbl.Text = "Fehler PictureBox Beilage " + e.Message;
                lbl.Font = _einstDisp.DispFont;
                flowLayoutPanel1.Controls.Add(lbl);

                throw;
            }
        }

        /// <summary>
        /// A click on a side-dish picture raises KasseDispDoubleClick with the whole bon list, the
        /// item and its full Menge.
        /// </summary>
        private void pic_Click(object sender, EventArgs e)
        {
            PictureBox pic = sender as PictureBox;

            BonDisplayData dat = pic.Tag as BonDisplayData;

            int bonmenge = dat.Menge;

            OnKasseDisplayDoubleClick(sender, 
                new KasseDisplayEvents(bonList, dat, bonmenge));


        }

        /// <summary>
        /// Keeps the shared per-item mark table in step: a non-zero amount adds or updates the
        /// entry for the ID with its colours, and 0 removes it, so AddLabel no longer restores a
        /// mark for that item.
        /// </summary>
        private void UpdatePrintmengeInList(string id, int printmenge, Color b, Color f)
        {
            if (Variablen.DicPrintMenge == null) Variablen.DicPrintMenge = new Dictionary<string, cColorAmount>();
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
                if (printmenge != 0) Variablen.DicPrintMenge.Add(id, new cColorAmount(printmenge, b,f));
            }
        }
        /// <summary>
        /// Handles a click on either label of a row: finished items are ignored, the row's
        /// highlight is toggled, and then the printed amount of the item, or of its comment group,
        /// is changed.
        /// </summary>
        private void ClickLabel(object sender)
        {
            Infragistics.Win.Misc.UltraLabel lbl = sender as Infragistics.Win.Misc.UltraLabel;

            BonDisplayData data = lbl.Tag as BonDisplayData;
            
            int bonmenge = 0;

            if (data.Status == "F") return;

            // A normal item toggles each of its labels on its own, using that label's current
            // colour to decide between GreenYellow and the colours from GetColor.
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
            {
                // A comment article uses the name label's colour to decide, then sets both labels
                // alike, so they never end up in different states.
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

            // Combined bons stop here, after the highlight toggle.
            if (data.IsCombiBon) return;

            // A click on the amount label marks a partial amount; a click on the name label is
            // handled in the else branch below.
            if (lbl.Name == "ME" && data.Status != "F")
            {
                // With more than one piece a number dialog asks how many to mark: 0 clears the
                // mark and restores the plain amount, and 2 out of 5 shows "2/5" and stores 2 for
                // the ID; a cancelled dialog leaves the amount unchanged.
                if (data.Menge > 1)
                {
                    FrmZifferneingabe frm = new FrmZifferneingabe(data);

                    if (frm.ShowDialog() == DialogResult.OK)
                    {
                        bonmenge = frm.Uebergabemenge;
                        if (bonmenge == 0)
                        {
                            data.PrintMenge = 0;
                            UpdatePrintmengeInList(data.ID, 0, Color.GreenYellow, Color.Black);
                            CheckControlsSetMenge(0, data, true);
                        }
                        else
                        {
                            lbl.Text = bonmenge.ToString() + "/" + data.Menge.ToString();
                            data.PrintMenge = bonmenge;
                            UpdatePrintmengeInList(data.ID, bonmenge, Color.GreenYellow, Color.Black);
                        }
                    }
                }
                else
                {
                    // With one piece or fewer the amount is marked as 1, so Menge 1 shows "1/1".
                    bonmenge = 1;
                    if (bonmenge == 0)
                    {
                        data.PrintMenge = 0;
                        UpdatePrintmengeInList(data.ID, 0, Color.GreenYellow, Color.Black);
                    }
                    else
                    {
                        lbl.Text = bonmenge.ToString() + "/" + data.Menge.ToString();
                        data.PrintMenge = bonmenge;
                        UpdatePrintmengeInList(data.ID, bonmenge, Color.GreenYellow, Color.Black);
                    }

                }

            }
            else
            {
                // A name-label click marks the whole amount, or, for a comment article, every item
                // that shares its Sortkz.
                bonmenge = data.Menge;
                if (data.isKommentarArtikel)
                {
                    // CheckControlsSetMengeSortkz reads PrintmengeProSorzkz before it is flipped,
                    // so the call has to come first: with the flag false the group is marked, with
                    // it true the group is cleared.
                    CheckControlsSetMengeSortkz(data);
                    if (!data.PrintmengeProSorzkz) data.PrintmengeProSorzkz = true;
                    else
                    {
                        data.PrintmengeProSorzkz = false;
                    }
                }
                else
                {
                    // Clicking an item whose full amount is already marked clears it: with Menge
                    // 3, a first click shows "3/3" and a second click brings back "3".
                    if (bonmenge == data.PrintMenge)
                    {
                        bonmenge = 0;
                    }

                    if (bonmenge == 0)
                    {
                        data.PrintMenge = 0;
                        UpdatePrintmengeInList(data.ID, 0, Color.GreenYellow, Color.Black);
                        CheckControlsSetMenge(0, data, true);
                    }
                    else
                    {
                      
                        CheckControlsSetMenge(bonmenge, data, false);
                        data.PrintMenge = bonmenge;
                        UpdatePrintmengeInList(data.ID, bonmenge, Color.GreenYellow, Color.Black);
                    }
                }

            }

            

        }

        /// <summary>
        /// sets the amount text of the amount labels that belong to the given item
        /// </summary>
        private void CheckControlsSetMenge(int menge, BonDisplayData data, bool reset)
        {
            // Each row panel is checked through its tagged children; the first child whose ID
            // differs ends the search in that row, and only the "ME" label of the matching item
            // gets its text changed.
            foreach (System.Windows.Forms.Control ctr in flowLayoutPanel1.Controls)
            {
                if (ctr is FlowLayoutPanel)
                {

                    foreach (System.Windows.Forms.Control ctr2 in ctr.Controls)
                    {
                        if (ctr2.Tag != null)
                        {
                            BonDisplayData data2 = ctr2.Tag as BonDisplayData;
                                    if (data.ID == data2.ID)
                                    {
                                        if (reset)
                                        {
                                            
                                                if (ctr2.Name == "ME")
                                                {
                                                    ctr2.Text = data.Menge.ToString();
                                                }
                                        
                                        }
                                        else
                                        {
                                            
                                                if (ctr2.Name == "ME")
                                                {
                                                    ctr2.Text = menge.ToString() + "/" + data.Menge.ToString();
                                                }
                                        
                                        }

                                    }
                                    else
                                    {
                                        break;
                                    }
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Marks or clears a whole comment group: other comment articles with the same Sortkz get
        /// their highlight switched, and each matching normal item gets its full amount marked or
        /// its mark removed, in line with the comment article's PrintmengeProSorzkz flag before
        /// ClickLabel flips it.
        /// </summary>
        private void CheckControlsSetMengeSortkz(BonDisplayData datakomm)
        {
            foreach (System.Windows.Forms.Control ctr in flowLayoutPanel1.Controls)
            {
                if (ctr is FlowLayoutPanel)
                {

                    foreach (System.Windows.Forms.Control ctr2 in ctr.Controls)
                    {
                        if (ctr2.Tag != null)
                        {
                            BonDisplayData data2 = ctr2.Tag as BonDisplayData;


                            // Other comment articles in the group are only recoloured; their
                            // amounts stay unchanged.
                            if (data2.isKommentarArtikel)
                            {

                                if (data2 != datakomm)
                                {
                                    if (data2.Sortkz == datakomm.Sortkz)
                                    {

                                        // A false flag means the group is being marked, so it
                                        // turns GreenYellow; a true flag means it is being
                                        // cleared, back to the colours GetColor gives for the
                                        // clicked comment article.
                                        if (!datakomm.PrintmengeProSorzkz)
                                        {
                                            if (data2.label != null)
                                            {
                                                data2.label.Appearance.BackColor = Color.GreenYellow;
                                                data2.label.Appearance.ForeColor = Color.Black;
                                            }

                                            if (data2.labelMe != null)
                                            {
                                                data2.labelMe.Appearance.BackColor = Color.GreenYellow;
                                                data2.labelMe.Appearance.ForeColor = Color.Black;
                                            }


                                        }
                                        else
                                        {
                                            ControlColor color = GetColor(datakomm);

                                            if (data2.label != null)
                                            {
                                                data2.label.Appearance.BackColor = color.BackColor;
                                                data2.label.Appearance.ForeColor = color.ForeColor;
                                            }
                                            if (data2.labelMe != null)
                                            {
                                                data2.labelMe.Appearance.BackColor = color.BackColor;
                                                data2.labelMe.Appearance.ForeColor = color.ForeColor;
                                            }

                                        }

                                    }
                                }
                            }
                            else
                            {

                                // Only the "ME" label of a normal item in the same Sortkz is
                                // handled; since it is the first child of its row, a different
                                // Sortkz ends the search in that row at once.
                                if (datakomm.Sortkz == data2.Sortkz)
                                {


                                    if (ctr2.Name == "ME")
                                    {

                                        // Clearing sets PrintMenge to 0, removes the stored mark
                                        // and shows the plain amount, coloured like the comment
                                        // article.
                                        if (datakomm.PrintmengeProSorzkz)
                                        {
                                            ControlColor color = GetColor(datakomm);
                                            data2.PrintMenge = 0;
                                            UpdatePrintmengeInList(data2.ID, 0, color.BackColor, color.ForeColor);

                                            ctr2.Text = data2.Menge.ToString();


                                            if (data2.label != null)
                                            {
                                                data2.label.Appearance.BackColor = color.BackColor;
                                                data2.label.Appearance.ForeColor = color.ForeColor;
                                            }
                                            if (data2.labelMe != null)
                                            {
                                                data2.labelMe.Appearance.BackColor = color.BackColor;
                                                data2.labelMe.Appearance.ForeColor = color.ForeColor;
                                            }

                                        }
                                        else
                                        {



                                            // Marking stores the full amount, so Menge 4 is shown
                                            // as "4/4" and kept in the shared table in
                                            // GreenYellow.
                                            data2.PrintMenge = data2.Menge;
                                            UpdatePrintmengeInList(data2.ID, data2.Menge, Color.GreenYellow, Color.Black);

                                            if (data2.label != null)
                                            {
                                                data2.label.Appearance.BackColor = Color.GreenYellow;
                                                data2.label.Appearance.ForeColor = Color.Black;
                                            }

                                            if (data2.labelMe != null)
                                            {
                                                data2.labelMe.Appearance.BackColor = Color.GreenYellow;
                                                data2.labelMe.Appearance.ForeColor = Color.Black;
                                            }

                                            ctr2.Text = data2.Menge.ToString() + "/" + data2.Menge.ToString();
                                        }
                                    }

                                }
                                else
                                {
                                    break;
                                }
                            }


                        }
                    }
                }

            }
        }
        #endregion

        #region eventhandler

        /// <summary>
        /// Both labels of every row send their clicks here.
        /// </summary>
        private void label_Click(object sender, EventArgs e)
        {
            ClickLabel(sender);
        }

        /// <summary>
        /// Moves the bon to another number chosen in the dialog: every item in bonList is moved
        /// from the current number to the new one, after which KasseDisplayRefresh is raised with
        /// the list.
        /// </summary>
        private void ultraButton2_Click(object sender, EventArgs e)
        {
            frmBonnummer frm = new frmBonnummer(_getbons,_tischnummer, _bonnummer);
            if (frm.ShowDialog() == DialogResult.OK)
            {
                decimal oldbonnummer = _bonnummer;
                decimal newbonnummer = frm.BonData.BonNr;
                foreach (BonDisplayData data in bonList)
                {
                    // If the target bon already has comment articles with this item's Sortkz,
                    // DeleteKommentarArtikel is called for the item before its bon number is
                    // changed.
                    if (CheckKommentarartikel(frm.BonData, data.Sortkz))
                    {
                        _insertBons.DeleteKommentarArtikel(data);
                        _insertBons.UpdateBonnummer(oldbonnummer, newbonnummer, data.ID);
                    }
                    else
                    {
                        _insertBons.UpdateBonnummer(oldbonnummer, newbonnummer, data.ID);
                    }
                }

                    // _bonnummer is not changed here; the refresh handlers get bonList, which
                    // still holds the items as they were before the move.
                    OnKasseDisplayRefresh(sender, new KasseDisplayEvents(bonList));
            }
        }


        /// <summary>
        /// True when the query returns at least one comment article of the given bon for this
        /// Sortkz; any exception counts as none found.
        /// </summary>
        private bool CheckKommentarartikel(BonDisplayData data, int sortkz)
        {
            try
            {
                List<BonDisplayData> lst =  _getbons.GetBonfromBondataKommentarArtikel(data,sortkz);
                if (lst.Count > 0)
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


        /// <summary>
        /// Opens the modal message dialog with this bon's items, the waiter list loaded from the
        /// query object and the display settings.
        /// </summary>
        private void btnMessage_Click_1(object sender, EventArgs e)
        {
            frmSendMessage frm = new frmSendMessage(
                bonList, _getbons.GetKellnerKadbsql(), _einstDisp);
            frm.ShowDialog();

        }

        /// <summary>
        /// Empties the item list but leaves the rows on screen; a later CheckBonsControls adds
        /// items back by ID.
        /// </summary>
        public void ClearBonList()
        {
            if (bonList != null) bonList.Clear();
        }


        /// <summary>
        /// Refreshes the rows of an item that is already shown, with newer data: it adds the item
        /// to bonList if its ID is new, works out colours like AddControl and rewrites every tagged
        /// label with the same ID.
        /// </summary>
        public void CheckBonsControls(BonDisplayData data)
        {
            if (bonList == null) bonList = new List<BonDisplayData>();
            // The ID check keeps repeated refreshes from adding the same item twice.
            if (!CheckBonlistIfDataExists(data)) bonList.Add(data);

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


            TimeSpan span = DateTime.Now - data.DatumVon;
            int timeSpan = Convert.ToInt32(span.TotalMinutes);


            if (timeSpan > _einstDisp.TTimeWait)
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



            
            // No rows are created here; an item without an existing row changes only bonList.
            foreach (System.Windows.Forms.Control ctr in flowLayoutPanel1.Controls)
            {
                if (ctr is FlowLayoutPanel)
                {

                    foreach (System.Windows.Forms.Control ctr2 in ctr.Controls)
                    {
                        if (ctr2.Tag != null)
                        {
                            if (ctr2.Tag is BonDisplayData)
                            {
                                BonDisplayData ddata = ctr2.Tag as BonDisplayData;
                                if (ddata.ID == data.ID)
                                {
                                    if (ctr2 is Infragistics.Win.Misc.UltraLabel)
                                    {
                                        Infragistics.Win.Misc.UltraLabel label = ctr2 as Infragistics.Win.Misc.UltraLabel;

                                        bool bme = false;

                                        // The existing labels are linked back to the new data
                                        // object, so later clicks and group marks change the
                                        // controls that are on screen.
                                        if (label.Name == "ME") 
                                        {
                                            bme = true;
                                            data.labelMe = label;
                                        }
                                        else data.label = label;


                                        label.Appearance.ForeColor = cFore;
                                        label.Appearance.BackColor = cBack;

                                        // The amount label is set to the plain Menge, so a "p/m"
                                        // marking shown before is replaced by this refresh.
                                        if (data.Menge2 > 0)
                                        {
                                            if (bme) label.Text = data.Menge.ToString();
                                            else label.Text = data.ArBez.PadRight(100);
   
                                        }
                                        else
                                        {
                                            if (data.Menge == 0)
                                            {
                                                if (bme) label.Text = string.Empty;
                                                else label.Text = "          " + data.ArBez.PadRight(100);
                                                
                                            }
                                            else
                                            {
                                                if (bme)  label.Text = data.Menge.ToString();
                                                else label.Text = data.ArBez.PadRight(100);
                                                
                                            }
                                        }
                                    } 
                                    // Every matching child, the row panel's label pair included,
                                    // gets the new data object as its tag, so later clicks read
                                    // the refreshed values.
                                    ctr2.Tag = data;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Counts items that are neither finished nor comment articles; an empty list counts as all
        /// ready.
        /// </summary>
        public void CheckIfAllReady()
        {
            int iisnotready = 0;
            foreach (BonDisplayData data1 in bonList)
            {
                if (data1.Status != "F" && !data1.isKommentarArtikel) iisnotready++;
            }

            // While anything is still open the delete button is hidden and the bon is not flagged
            // for deletion.
            if (iisnotready > 0)
            {
                deleteThisBon = false;
                btnDelBon.Visible = false;
            }
            else
            {
                // When all is ready, immediate-delete mode sets DeleteThisBon and leaves the
                // button as it is; otherwise the delete button is shown.
                if (Variablen.BBonsSofortLoeschen) deleteThisBon = true;
                else btnDelBon.Visible = true;
            }
        }

        /// <summary>
        /// Linear search by item ID, used so that CheckBonsControls adds each ID to bonList once.
        /// </summary>
        public bool CheckBonlistIfDataExists(BonDisplayData data)
        {
            foreach (BonDisplayData data1 in bonList)
            {
                if (data1.ID == data.ID) return true;
            }
            return false;
        }
        /// <summary>
        /// Forwards presses on the header panel to this control's own MouseDown, so handlers
        /// attached to the control also see them.
        /// </summary>
        private void panel2_MouseDown(object sender, MouseEventArgs e)
        {
            this.OnMouseDown(e);
        }
        /// <summary>
        /// The delete button raises KasseDispDeleteGesBon with this control as sender and the whole
        /// item list.
        /// </summary>
        private void ultraButton2_Click_1(object sender, EventArgs e)
        {
            OnKasseDispDeleteGesBon(this, new KasseDisplayEvents(bonList));
        }

        /// <summary>
        /// The ready button raises KasseDisplayBonsReady with this control as sender and the whole
        /// item list.
        /// </summary>
        private void btnFertig_Click(object sender, EventArgs e)
        {
            OnKasseDispBonsReady(this, new KasseDisplayEvents(bonList));
        }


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

        #endregion

        /// <summary>
        /// Runs once a second while the new-bon graphic is active, switching the header panel
        /// between light yellow and light sky blue on each tick.
        /// </summary>
        private void tmBon_Tick(object sender, EventArgs e)
        {

            if(_einstDisp.NeueBonsgraf && _firstBon.NewBon)
            {
                TimeSpan span = DateTime.Now - _firstBon.DatumVon;
                int timeSpan = Convert.ToInt32(span.TotalMinutes);

                // Once the first item is older than NeueBonsDuration minutes the new-bon status is
                // written back, the timer stops and the header returns to light sky blue; with a
                // duration of 5, a bon 6 minutes old stops on the next tick.
                if (timeSpan > _einstDisp.NeueBonsDuration)
                {

                    _insertBons.UpdateBonNewBonStatus(_firstBon, istablesorted);
                    tmBon.Enabled = false;
                    this.panel2.BackColor = Color.LightSkyBlue;


                    btnNewBon.Visible = false;
                }
                else
                {
                    if (panel2.BackColor == Color.LightYellow)
                        panel2.BackColor = Color.LightSkyBlue;
                    else panel2.BackColor = Color.LightYellow;
                }
            }

        }

        /// <summary>
        /// Clicking the header acknowledges a new bon at once: the timer stops, the colour resets
        /// and the status is written back without waiting for the duration.
        /// </summary>
        private void panel2_MouseClick(object sender, MouseEventArgs e)
        {
            if (_einstDisp.NeueBonsgraf && _firstBon.NewBon)
            {
                tmBon.Enabled = false;
                this.panel2.BackColor = Color.LightSkyBlue;

                _insertBons.UpdateBonNewBonStatus(_firstBon, istablesorted);
                btnNewBon.Visible = false;
            }
        }

        /// <summary>
        /// The NEU button acknowledges a new bon in the same way as a click on the header panel.
        /// </summary>
        private void btnNewBon_Click(object sender, EventArgs e)
        {
            if (_einstDisp.NeueBonsgraf && _firstBon.NewBon)
            {
                tmBon.Enabled = false;
                this.panel2.BackColor = Color.LightSkyBlue;

                _insertBons.UpdateBonNewBonStatus(_firstBon, istablesorted);

                btnNewBon.Visible = false;
            }
        }

     
    }
}
