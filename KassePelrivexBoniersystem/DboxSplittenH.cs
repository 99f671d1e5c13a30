/*
 * Shows the lines of a bill in two lists for splitting, and turns a tap on a line into a command
 * for the register: the list's Tag (SPLITT1 or SPLITT2) plus "row|whole-carrier flag|quantity"
 * goes to KassePelrivexFilePCOM.WriteKasseFile. The record strings are kept in list1 and list2.
 * InsertListItem, DeleteListItem and UpdateListItem edit them by 1-based position, and
 * ListItemsFinished rebuilds both views from them. Main lines (type 1) collect the type 2 lines
 * that follow them; those lines are sent along with them, and the Zoom button shows or hides them
 * in lstPos1. After a plain line is sent, further taps are ignored until SetAktivFalse is called;
 * the command buttons write their command word and close the form.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;

namespace KassePelrivexBoniersystem
{
    public partial class DboxSplittenH : Form
    {
        #region Variables
        /// <summary>
        /// Device whose KasseDaten supplies the window position, the flag string (Daten2), the
        /// initial records (KasseList) and the display options read in Load and Shown.
        /// </summary>
        private PelrivexKasseDevice _MKD;

        /// <summary>
        /// Middle field of every message sent from a list tap: 1 while chkretrkomplett is checked,
        /// otherwise 0, kept in step by chkretrkomplett_CheckedChanged.
        /// </summary>
        private int swRetrKomp = 0;

        /// <summary>
        /// True from Shown until FormClosed; read from outside through IsWindowShown.
        /// </summary>
        private bool isWindowShown = false;
        /// <summary>
        /// Set when a plain ("N") line has been sent and then blocks lstPos1_MouseUp until
        /// SetAktivFalse clears it; taps on main lines do not set it.
        /// </summary>
        private bool isAktiv = false;

        private double scaleFont = 0;
        private double scaleY = 0;
        /// <summary>
        /// Only scaleX is written, by slResizer1_AfterResize; no shown code reads the three scale
        /// fields.
        /// </summary>
        private double scaleX = 0;
        /// <summary>
        /// True when flag position 3 is '2'; btnOK_Click then sends UEBERNEHMEN instead of
        /// RECHNUNG.
        /// </summary>
        private bool _isMB = false;
        /// <summary>
        /// Set to true on every path that closes the form and reset to false in Shown.
        /// </summary>
        private bool isClosingOK = false;
        /// <summary>
        /// Zoom state driven by btnZoom_Click; while true, FillListSplitt1 shows every type 2 line
        /// and not only those with a price.
        /// </summary>
        private bool isZoom = false;

        /// <summary>
        /// Most recent main ("H") item built for lstPos1 (and lastHauptItem2 for lstPos2); each
        /// following "B" item is added to its SplittItems. The field is not reset between rebuilds.
        /// </summary>
        private ListViewItem lastHauptItem = null;
        private ListViewItem lastHauptItem2 = null;

        /// <summary>
        /// Raw record strings for the upper (list1) and lower (list2) view; the views are always
        /// rebuilt from these, so they are what the edit methods change.
        /// </summary>
        private List<string> list1;
        private List<string> list2;

        /// <summary>
        /// Index of the last tapped item in either list; FillListSplitt1 uses it to scroll lstPos1
        /// back to that place after a rebuild, and -1 means no position to restore.
        /// </summary>
        private int lvIndex1 = -1;



        #endregion Variables

        #region öffnentlicheFunktionen
        /// <summary>
        /// Builds the form for the device: places it at the device coordinates, registers it as the
        /// device's current and front form, applies the flag string and fills lstPos1 from
        /// KasseList. If anything throws, it logs the error, sends "C" (the same word as Zurück)
        /// and closes.
        /// </summary>
        public DboxSplittenH(PelrivexKasseDevice mkd)
        {
            try
            {
                InitializeComponent();

                _MKD = mkd;
                // Shown sets the location again after the window state is applied.
                Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);

                _MKD.KasseDaten.FormBringToFront = this;

                _MKD.KasseDaten.ActualForm = this;

                lstPos1.Items.Clear();

                this.BackColor = clsVariablen.FormBackColor;
                lstPos1.BackColor = Color.WhiteSmoke;
                lstPos2.BackColor = Color.WhiteSmoke;

                isAktiv = false;

                lblMenge.Text = string.Empty;

                // list1 must exist before FillListSplittInit1, which appends each initial record
                // to it.
                list1 = new List<string>();
                list2 = new List<string>();

                // Runs after InitializeComponent has wired chkretrkomplett_CheckedChanged, so
                // setting the checkbox here also sets swRetrKomp.
                WerteEinstellen(mkd.KasseDaten.Daten2);

                // Only the upper list is filled at start; lstPos2 stays empty until
                // ListItemsFinished runs with records in list2.
                FillListSplittInit1(mkd.KasseDaten.KasseList);

                lvIndex1 = -1;
            }
            catch (Exception ex)
            {
                clsLogException clex = new clsLogException(ex, clsVariablen.Workstation);
                // Reports the failure to the register as a cancel before closing.
                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);

                isClosingOK = true;
                Close();
            }

        }
        #endregion öffentlicheFunktionen

        #region Properties
        public bool IsWindowShown
        {
            get { return isWindowShown; }
        }

        #endregion Properties

        #region privateFunktionen

        /// <summary>
        /// Reads the first field of the data as a row of flag characters, one per position. Example
        /// "10120": Tisch umbuchen is shown, Chip is hidden, Maison is shown, the bill button reads
        /// "Übernehmen" with _isMB true, and the checkbox is unchecked. A string shorter than five
        /// characters throws at the first missing position; the exception is only logged, and the
        /// settings made up to that point stay.
        /// </summary>
        private void WerteEinstellen(string daten)
        {
            try
            {
                string[] strings = clsHelpFunc.SplittStringData(daten);
                char[] dataschalter = strings[0].ToCharArray();

                if (dataschalter[0] == '1')
                {
                    btnTiUmbu.Visible = true;
                }
                else
                {
                    btnTiUmbu.Visible = false;
                }

                if (dataschalter[1] == '1')
                {
                    btnChip.Visible = true;
                }
                else
                {
                    btnChip.Visible = false;
                }

                if (dataschalter[2] == '1')
                {
                    btnMaison.Visible = true;
                }
                else
                {
                    btnMaison.Visible = false;
                }

                // Position 3 has three states: '1' shows the bill button, '2' shows it relabelled
                // for takeover, and any other value hides it.
                if (dataschalter[3] == '1')
                {
                    btnRechnung.Visible = true;
                    btnRechnung.Text = "Rechnung";
                    _isMB = false;
                }
                else if (dataschalter[3] == '2')
                {
                    btnRechnung.Visible = true;
                    btnRechnung.Text = "Übernehmen";
                    _isMB = true;
                }
                else
                {
                    btnRechnung.Visible = false;
                    _isMB = false;
                }

                if (dataschalter[4] == '1')
                {
                    chkretrkomplett.Checked = true;
                }
                else
                    chkretrkomplett.Checked = false;

                lvIndex1 = -1;
            }
            catch (Exception ex)
            {
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Turns one record into a row for lstPos1. The fields are: 0 line number, 1 first column
        /// text, 2 sign, 3 quantity in thousandths, 4 article text, 5 unit price in cents, and an
        /// optional 6 line type. The Tag gets the type letter, the item's 1-based position in the
        /// source list as five digits (index 7 gives "00007"), and whether the price is above zero.
        /// On any parse error it logs the error and returns a "Fehler" row with no Tag.
        /// </summary>
        private ListViewItem CreateListViewItem(string s, int index)
        {
            try
            {
                string[] strings = clsHelpFunc.SplittStringData(s);

                ListViewItem item1 = new ListViewItem(strings[1]);

                // Example: quantity "2500" with sign "-" gives -2.5; the quantity is rounded to
                // three decimals before the sign is applied.
                double menge = Math.Round(double.Parse(strings[3]) / (double)1000, 3);
                if (strings[2] == "-")
                    menge *= -1;

                item1.SubItems.Add(clsHelpFunc.FormatDouble3(menge));

                // Example: "350" gives 3.50; a price of zero or less marks the line as having no
                // price, which decides whether FillListSplitt1 shows a type 2 line.
                double einzelpreis = Math.Round(double.Parse(strings[5]) / (double)100, 2);
                bool isPrice = false;
                if (einzelpreis > 0)
                    isPrice = true;

                // The article text is padded to 20 characters so that the price follows it in the
                // monospaced list font.
                item1.SubItems.Add(strings[4].Trim().PadRight(20) + clsHelpFunc.FormatDouble2(einzelpreis));
                // The fourth column shows the record's line number with leading zeros dropped by
                // int.Parse, e.g. "007" gives "7"; a non-numeric value throws and yields the
                // "Fehler" row.
                item1.SubItems.Add(int.Parse(strings[0].Trim()).ToString());

                if (strings.Length > 6)
                {
                    if (strings[6] == "1")
                    {
                        // Per-subitem colours take effect only with UseItemStyleForSubItems off;
                        // only the fourth cell of a main line turns red.
                        item1.UseItemStyleForSubItems = false;
                        item1.SubItems[3].BackColor = Color.Red;

                        item1.Tag = new SplittItems("H", string.Format("{0:D5}", index), isPrice);
                        lastHauptItem = item1;
                    }
                    // A type 2 line is attached to the last main line only when lstPos1 already
                    // holds rows; its SplittItems keeps the item, and a tap on the main line sends
                    // it too.
                    if (strings[6] == "2")
                    {
                        item1.Tag = new SplittItems("B", string.Format("{0:D5}", index), isPrice);
                        if (lstPos1.Items.Count > 0)
                        {
                            if (lastHauptItem.Tag is SplittItems)
                            {
                                SplittItems si = lastHauptItem.Tag as SplittItems;
                                si.AddItem(item1);
                            }
                        }
                    }
                    // Any type value other than 0, 1 or 2 leaves the Tag null.
                    if (strings[6] == "0")
                    {
                        item1.Tag = new SplittItems("N", string.Format("{0:D5}", index), isPrice);
                    }
                }
                else
                    // A record without the type field (six fields) counts as a plain item.
                    item1.Tag = new SplittItems("N", string.Format("{0:D5}", index), isPrice);

                return item1;
            }
            catch (Exception ex)
            {
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
                return new ListViewItem("Fehler");
            }
        }
        /// <summary>
        /// Same parsing as CreateListViewItem, for lstPos2: type 2 lines are attached to
        /// lastHauptItem2, and the check for existing rows looks at lstPos2.
        /// </summary>
        private ListViewItem CreateList2ViewItem(string s, int index)
        {
            try
            {
                string[] strings = clsHelpFunc.SplittStringData(s);

                ListViewItem item1 = new ListViewItem(strings[1]);

                double menge = Math.Round(double.Parse(strings[3]) / (double)1000, 3);
                if (strings[2] == "-")
                    menge *= -1;
                item1.SubItems.Add(clsHelpFunc.FormatDouble3(menge));

                double einzelpreis = Math.Round(double.Parse(strings[5]) / (double)100, 2);
                bool isPrice = false;
                if (einzelpreis > 0)
                    isPrice = true;
                item1.SubItems.Add(strings[4].Trim().PadRight(20) + clsHelpFunc.FormatDouble2(einzelpreis));
                item1.SubItems.Add(int.Parse(strings[0].Trim()).ToString());

                if (strings.Length > 6)
                {
                    if (strings[6] == "1")
                    {
                        item1.UseItemStyleForSubItems = false;
                        item1.SubItems[3].BackColor = Color.Red;

                        item1.Tag = new SplittItems("H", string.Format("{0:D5}", index), isPrice);
                        lastHauptItem2 = item1;
                    }
                    if (strings[6] == "2")
                    {
                        item1.Tag = new SplittItems("B", string.Format("{0:D5}", index), isPrice);
                        if (lstPos2.Items.Count > 0)
                        {
                            if (lastHauptItem2.Tag is SplittItems)
                            {
                                SplittItems si = lastHauptItem2.Tag as SplittItems;
                                si.AddItem(item1);
                            }
                        }
                    }
                    if (strings[6] == "0")
                    {
                        item1.Tag = new SplittItems("N", string.Format("{0:D5}", index), isPrice);
                    }
                }
                else
                    item1.Tag = new SplittItems("N", string.Format("{0:D5}", index), isPrice);

                return item1;
            }
            catch (Exception ex)
            {
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
                return new ListViewItem("Fehler");
            }
        }
        /// <summary>
        /// First fill of lstPos1: each record is also appended to list1, so list1 ends up holding
        /// exactly the initial records. Type 2 lines are attached to their main line either way,
        /// but only those with a price get their own row. Example: main line, then a type 2 line at
        /// 0.00, then one at 1.20: the rows are the main line and the 1.20 line.
        /// </summary>
        private void FillListSplittInit1(List<string> list)
        {
            try
            {
                lstPos1.Items.Clear();
                if (list1 == null)
                    list1 = new List<string>();

                int index = 1;
                foreach (string s in list)
                {
                    list1.Add(s);
                    ListViewItem item = CreateListViewItem(s, index);
                    SplittItems si = null;
                    if (item.Tag is SplittItems)
                    {
                        si = item.Tag as SplittItems;
                    }
                    if (si.Art != "B")
                    {
                        lstPos1.Items.Add(item);
                    }
                    else
                    {
                        if(si.IsPrice)
                            lstPos1.Items.Add(item);
                    }
                    index++;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("FillListSplitt1 " + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Rebuilds lstPos1 from the stored records without changing list1, then restores the
        /// scroll position. Type 2 lines appear when they have a price or while zoom is on. Because
        /// each main line gets a new SplittItems here, the type 2 lines attached to it are
        /// collected afresh on every rebuild.
        /// </summary>
        private void FillListSplitt1(List<string> list)
        {
            try
            {
                lstPos1.Items.Clear();
                int index = 1;
                foreach (string s in list)
                {
                    
                    ListViewItem item = CreateListViewItem(s, index);

                    SplittItems si = null;
                    if (item.Tag is SplittItems)
                    {
                        si = item.Tag as SplittItems;
                    }
                    if (si.Art != "B")
                        lstPos1.Items.Add(item);
                    else
                    {
                        if (isZoom || si.IsPrice)
                        {
                            lstPos1.Items.Add(item);
                        }
                    }
                    index++;
                }

                // 04/2023 um die Selectkeys / Pos nach unten zu moven
                if (lstPos1.Items.Count == 0) lvIndex1 = -1;
                else
                {
                    if (lvIndex1 != -1)
                    {
                        // Keeps the last tapped row at the top: if the list shrank so that the old
                        // index equals the count, it moves to the last row (lvIndex1 5 with 5 rows
                        // becomes 4); if the list shrank further, the position is dropped.
                        if (lstPos1.Items.Count >= lvIndex1)
                        {
                            if (lstPos1.Items.Count == lvIndex1) { lvIndex1 = lstPos1.Items.Count - 1; }

                            lstPos1.TopItem = lstPos1.Items[lvIndex1];
                        }
                        else lvIndex1 = -1;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("FillListSplitt1 " + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Rebuilds lstPos2 from the stored records and shows every record, including type 2 lines
        /// without a price.
        /// </summary>
        private void FillListSplitt2(List<string> list)
        {
            try
            {
                lstPos2.Items.Clear();
                if (list2 == null)
                    list2 = new List<string>();
                int index = 1;
                foreach (string s in list)
                {
                    ListViewItem item = CreateList2ViewItem(s, index);
                    SplittItems si = null;
                    if (item.Tag is SplittItems)
                    {
                        si = item.Tag as SplittItems;
                    }
                    lstPos2.Items.Add(item);
                    index++;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("FillListSplitt1 " + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }

        }
        #endregion privateFunktionen
        #region Events

        /// <summary>
        /// Appends a record to list1 for splitt 1 and to list2 for any other value; the view
        /// changes only when ListItemsFinished runs.
        /// </summary>
        public void InsertListItem(string data, int splitt)
        {
            try
            {
                if (splitt == 1)
                {
                    list1.Add(data);
                }
                else
                {
                    list2.Add(data);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("InsertListItem DboxSplitten" + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Removes the record whose 1-based position equals the first field of the data, e.g.
        /// "3|..." removes the third record. Later records move up one place, so later positions
        /// refer to the shortened list. A position outside the list removes nothing.
        /// </summary>
        public void DeleteListItem(string data, int splitt)
        {
            ListView lnext = null;
            List<string> lnextString = null;

            try
            {
                if (splitt == 1)
                    lnextString = list1;
                else
                    lnextString = list2;

                string[] strings2 = clsHelpFunc.SplittStringData(data);
                int di = int.Parse(strings2[0]);
                int index = 0;
                foreach (string s in lnextString)
                {
                    if (index + 1 == di)
                    {
                        // The break is needed because changing the list inside its own foreach
                        // would throw on the next step of the loop.
                        lnextString.Remove(s);
                        break;
                    }
                    index++;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("DeleteListItem DboxSplitten " + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }

        }

        /// <summary>
        /// Replaces the record at the 1-based position given by the first field of the data with
        /// the data itself, keeping its place: it removes the record at that position and inserts
        /// the new string at the same index. A position outside the list changes nothing.
        /// </summary>
        public void UpdateListItem(string data, int splitt)
        {
            ListView lnext = null;
            List<string> lnextString = null;
            try
            {
                if (splitt == 1)
                    lnextString = list1;
                else
                    lnextString = list2;

                int index = 0;
                string[] strings2 = clsHelpFunc.SplittStringData(data);
                int di = int.Parse(strings2[0]);
                foreach (string s in lnextString)
                {
                    if (index + 1 == di)
                    {
                        lnextString.Remove(s);
                        lnextString.Insert(index, data);
                        break;
                    }
                    index++;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("UpdateListItem DboxSplitten " + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }

        }

        /// <summary>
        /// Ends a batch of Insert, Delete and Update calls by rebuilding both lists from the stored
        /// records; before this call the views still show the old state.
        /// </summary>
        public void ListItemsFinished()
        {
            try
            {
                if (list1 != null)
                {
                    FillListSplitt1(list1);
                }

                if (list2 != null)
                    FillListSplitt2(list2);
            }
            catch (Exception ex)
            {
                MessageBox.Show("ListItemsFinished DboxSplitten " + ex.Message);
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }

        }

        /// <summary>
        /// Opens the quantity dialog modally, choosing the handheld form when handheld mode is on;
        /// if opening it throws, the register is sent "C".
        /// </summary>
        public void SplittMenge()
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    DboxMengeSplittH dboxMSH = new DboxMengeSplittH(_MKD);
                    dboxMSH.ShowDialog();
                }
                else
                {
                    DboxMengeSplitt dboxMS = new DboxMengeSplitt(_MKD);
                    dboxMS.ShowDialog();
                }

            }
            catch (Exception)
            {
                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Sends the bill command, or the takeover command when the flag string set _isMB, and
        /// closes.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            string aktion = "RECHNUNG";
            if (_isMB)
            {
                aktion = "UEBERNEHMEN";
            }
            KassePelrivexFilePCOM.WriteKasseFile(aktion, clsVariablen.Workstation);
            isClosingOK = true;
            Close();
        }

        /// <summary>
        /// Shows the device's Daten2 text as an error box and answers the register with "OK" once
        /// the box returns OK.
        /// </summary>
        public void SetMessageBox()
        {
            if (MessageBox.Show(_MKD.KasseDaten.Daten2, "Achtung", MessageBoxButtons.OK, MessageBoxIcon.Error) == DialogResult.OK)
            {
                KassePelrivexFilePCOM.WriteKasseFile("OK", clsVariablen.Workstation);
            }
        }
        /// <summary>
        /// Applies the display options before the form appears: a larger list font when
        /// BonierzeilenGroß is set, column widths scaled by XScale, and the transfer button label
        /// for the current mode. Example: a width of 400 with XScale 1.5 becomes 600.
        /// </summary>
        private void DboxSplitten_Load(object sender, EventArgs e)
        {
            if (_MKD.KasseDaten.BonierzeilenGroß)
            {
                lstPos1.Font = new Font("Courier New", 22.0f, FontStyle.Bold);
                lstPos2.Font = new Font("Courier New", 22.0f, FontStyle.Bold);
            }

            // The loop stops before the last column, the zero-width Zeile column.
            for (int i = 0; i < lstPos1.Columns.Count - 1; i++)
            {
                lstPos1.Columns[i].Width = (int)((double)lstPos1.Columns[i].Width * clsVariablen.XScale);
            }
            for (int i = 0; i < lstPos2.Columns.Count - 1; i++)
            {
                lstPos2.Columns[i].Width = (int)((double)lstPos2.Columns[i].Width * clsVariablen.XScale);
            }

            if (clsVariablen.isSBModus)
            {
                btnTiUmbu.Text = "Konto umbuchen";
            }
            else
            {
                btnTiUmbu.Text = "Tisch umbuchen";
            }
        }

        private void DboxSplitten_FormClosed(object sender, FormClosedEventArgs e)
        {
            isWindowShown = false;
        }

        /// <summary>
        /// Also runs on Esc, since this button is the form's CancelButton; sends "C" and closes.
        /// </summary>
        private void btnZurueck_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
            isClosingOK = true;
            Close();
        }

        private void btnTiUmbu_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("UMBUCHEN", clsVariablen.Workstation);
            isClosingOK = true;
            Close();
        }

        private void btnChip_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("CHIP", clsVariablen.Workstation);
            isClosingOK = true;
            Close();
        }

        /// <summary>
        /// Shared Click handler for all ten digit buttons: each press appends its digit, so 1 then
        /// 2 gives "12". btnC and every list tap clear the text.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            Button b = (Button)sender;
            lblMenge.Text += b.Text;
        }

        private void chkretrkomplett_CheckedChanged(object sender, EventArgs e)
        {
            if (chkretrkomplett.Checked)
                swRetrKomp = 1;
            else
                swRetrKomp = 0;
        }

        /// <summary>
        /// Applies full screen or normal state, puts the form back at the device coordinates and
        /// marks it shown.
        /// </summary>
        private void DboxSplitten_Shown(object sender, EventArgs e)
        {
            if (_MKD.KasseDaten.Vollbild)
                WindowState = FormWindowState.Maximized;
            else
                WindowState = FormWindowState.Normal;

            Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);

            isClosingOK = false;
            isWindowShown = true;

            BringToFront();
        }

        private void btnC_Click(object sender, EventArgs e)
        {
            lblMenge.Text = string.Empty;
        }

        /// <summary>
        /// Called from outside once the register has handled a sent line, so that list taps are
        /// accepted again.
        /// </summary>
        public void SetAktivFalse()
        {
            isAktiv = false;
        }

        /// <summary>
        /// Handles taps in both lists and sends the list's Tag as the command. For a plain line it
        /// sends "row|flag|quantity", e.g. "00007|1|005", and locks further taps. For a main line
        /// it sends one such string for the main line and one for each attached type 2 line. Taps
        /// on type 2 lines send nothing. The typed quantity is cleared in every case.
        /// </summary>
        private void lstPos1_MouseUp(object sender, MouseEventArgs e)
        {
            if (isAktiv == true) return;

            ListView tempLA = (ListView)sender;

            if (tempLA.SelectedItems.Count > 0)
            {
                string s = string.Empty;
                int menge = 0;

                // An empty quantity field sends 0; D3 pads to at least three digits, so 5 becomes
                // "005" and 1234 stays "1234".
                if (string.IsNullOrEmpty(lblMenge.Text))
                    menge = 0;
                else
                    menge = int.Parse(lblMenge.Text);
                int index = tempLA.SelectedItems[0].Index + 1;
                string zeilennummer = "00000";
                SplittItems si = null;
                if (tempLA.SelectedItems[0].Tag is SplittItems)
                {
                    si = tempLA.SelectedItems[0].Tag as SplittItems;
                    zeilennummer = si.Zeilennummer;
                    lvIndex1 = tempLA.SelectedItems[0].Index;
                }

                if (si.Art == "N")
                {
                    s = zeilennummer + "|" + swRetrKomp.ToString() + "|" + string.Format("{0:D3}", menge);
                    isAktiv = true;
                    KassePelrivexFilePCOM.WriteKasseFile(tempLA.Tag.ToString(), s, clsVariablen.Workstation);
                    lblMenge.Text = string.Empty;
                }
                else
                {
                    if ((si.Art == "H") && (si.Zoomed == false))
                    {
                        s = zeilennummer + "|" + swRetrKomp.ToString() + "|" + string.Format("{0:D3}", menge);

                        List<string> strl = new List<string>();
                        strl.Add(s);

                        foreach (ListViewItem it in si.ListItems)
                        {
                            s = (it.Tag as SplittItems).Zeilennummer + "|" + swRetrKomp.ToString() + "|" + string.Format("{0:D3}", menge);
                            strl.Add(s);
                        }

                        KassePelrivexFilePCOM.WriteKasseFile(tempLA.Tag.ToString(), strl, clsVariablen.Workstation);
                    }
                    // While the main line is zoomed, its own string always carries 0 in the middle
                    // field; its type 2 lines still carry the checkbox value.
                    if ((si.Art == "H") && (si.Zoomed == true))
                    {
                        s = zeilennummer + "|" + "0" + "|" + string.Format("{0:D3}", menge);

                        List<string> strl = new List<string>();
                        strl.Add(s);

                        foreach (ListViewItem it in si.ListItems)
                        {
                            s = (it.Tag as SplittItems).Zeilennummer + "|" + swRetrKomp.ToString() + "|" + string.Format("{0:D3}", menge);
                            strl.Add(s);
                        }

                        KassePelrivexFilePCOM.WriteKasseFile(tempLA.Tag.ToString(), strl, clsVariablen.Workstation);
                    }
                }


            }
            // Clears the quantity even when no row was selected, so a typed quantity applies only
            // to the next tap.
            lblMenge.Text = string.Empty;

        }

        private void btnMaison_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("MAISON", clsVariablen.Workstation);
            isClosingOK = true;
            Close();
        }

        /// <summary>
        /// Keeps the horizontal factor reported by the resizer after it rescales the form.
        /// </summary>
        private void slResizer1_AfterResize(object sender, Klik.Windows.Forms.SizeLib.v3.AfterResizeEventArgs e)
        {
            scaleX = e.XScale;
        }

        /// <summary>
        /// Toggles the checkbox when the panel around it is clicked, which also updates swRetrKomp
        /// through CheckedChanged.
        /// </summary>
        private void panel1_MouseClick(object sender, MouseEventArgs e)
        {
            if (chkretrkomplett.Checked)
                chkretrkomplett.Checked = false;
            else
                chkretrkomplett.Checked = true;
        }

        private void DboxSplitten_FormClosing(object sender, FormClosingEventArgs e)
        {

        }

        private void DboxSplitten_SizeChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Focus comes first so that the PageDown key sent by SendKeys reaches lstPos1 and scrolls
        /// it by one page.
        /// </summary>
        private void btnDown_Click(object sender, EventArgs e)
        {
            lstPos1.Focus();
            SendKeys.Send("{PGDN}");
        }

        private void btnUp_Click(object sender, EventArgs e)
        {
            lstPos1.Focus();
            SendKeys.Send("{PGUP}");
        }

        /// <summary>
        /// Expands or collapses one main line in lstPos1: a zoomed line has all its attached lines
        /// removed, and otherwise they are inserted directly below it in order. If the main line is
        /// the last row, they are appended. Example: a main line at index 2 with two attached lines
        /// puts them at 3 and 4. Other line types are ignored.
        /// </summary>
        private void ZoomListElemente(ListViewItem it)
        {
            if ((it.Tag as SplittItems).Art == "H")
            {
                if ((it.Tag as SplittItems).Zoomed == true)
                {
                    (it.Tag as SplittItems).Zoomed = false;
                    foreach (ListViewItem item in (it.Tag as SplittItems).ListItems)
                    {
                        lstPos1.Items.Remove(item);
                    }
                }
                else
                {
                    bool isLastPos = false;
                    int index = it.Index;
                    (it.Tag as SplittItems).Zoomed = true;
                    if (index == lstPos1.Items[lstPos1.Items.Count - 1].Index)
                    {
                        isLastPos = true;
                    }
                    foreach (ListViewItem item in (it.Tag as SplittItems).ListItems)
                    {
                        if (isLastPos)
                        {
                            lstPos1.Items.Add(item);
                        }
                        else
                        {

                            lstPos1.Items.Insert(++index, item);
                        }
                    }
                }

            }

        }
        /// <summary>
        /// The button colour holds the zoom state: LightSteelBlue means off, and a press turns it
        /// red and on, or back. When zoom goes off, each main line in lstPos1 is marked unzoomed
        /// and only its attached lines without a price are removed. When zoom goes on, each main
        /// line is marked zoomed, any attached line already shown is removed, and all are
        /// reinserted below it in order. Example: a main line at 2 with an unpriced B1 and a priced
        /// B2 at 3 ends with B1 at 3 and B2 at 4.
        /// </summary>
        private void btnZoom_Click(object sender, EventArgs e)
        {
            if (btnZoom.BackColor == Color.LightSteelBlue)
            {
                isZoom = true;
                btnZoom.BackColor = Color.Red;
            }
            else
            {
                isZoom = false;
                btnZoom.BackColor = Color.LightSteelBlue;
            }

            //für die Umsetzung, dass nur die Preise angezeigt werden!!!!!
            foreach (ListViewItem it in lstPos1.Items)
            {
                if ((it.Tag as SplittItems).Art == "H")
                {
                    if (isZoom == false)
                    {
                        (it.Tag as SplittItems).Zoomed = false;
                        foreach (ListViewItem item in (it.Tag as SplittItems).ListItems)
                        {
                            if ((item.Tag as SplittItems).IsPrice == true)
                            { }
                            else
                                lstPos1.Items.Remove(item);
                        }
                    }
                    else
                    {
                        bool isLastPos = false;
                        int index = it.Index;
                        (it.Tag as SplittItems).Zoomed = true;
                        if (index == lstPos1.Items[lstPos1.Items.Count - 1].Index)
                        {
                            isLastPos = true;
                        }
                        foreach (ListViewItem item in (it.Tag as SplittItems).ListItems)
                        {
                            // Removing a priced line that is already shown keeps it from appearing
                            // twice when all attached lines are reinserted.
                            if (lstPos1.Items.Contains(item))
                                lstPos1.Items.Remove(item);

                            if (isLastPos)
                            {
                                lstPos1.Items.Add(item);
                            }
                            else
                            {

                                lstPos1.Items.Insert(++index, item);
                            }
                        }
                    }

                }
            }
        }
        #endregion


    }
}
