/*
 * Lets the user set up an order-suggestion report: which warehouses to include, all suppliers or
 * one, and several output options. The constructor stores the caller's Pervasive connection, works
 * out the report folder, shows a splash screen and builds the supplier popup grid. form_show then
 * reads the current settings from help and loads both pick lists from the database. It resets
 * every option to its default and opens the form modally. The shared cmd and sSQL fields are
 * reused by each query, so each query resets CommandText and Parameters before it runs. The splash
 * opened in the constructor is closed in Shown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO.Ports;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinEditors;

namespace KAWEBVSQL
{
    public partial class formKAWEBVSQL : Form
    {
        #region Deklarationen
        /// <summary>
        /// Read once from the current thread's culture when the type is first used, and shared by
        /// all instances.
        /// </summary>
        public static string sDecSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        public static string sGroupSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;

        /// <summary>
        /// The connection is owned by the caller and is never opened or closed here; cmd is bound
        /// to it once and reused for every query.
        /// </summary>
        private PsqlConnection _con;
        private string sSQL;
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private PsqlDataReader _dr;
        private string sPRSTART;
        private string sDataPath;
        private string sReportPath;
        private string sFaName;
        private Boolean bAusgabe_A4;
        /// <summary>
        /// When true, Load closes the form right after showing the splash screen.
        /// </summary>
        private Boolean bExit;
        private DateTime dtKassendatum;
        public string sMyWSNR;
        public kahelp.clsKahelp help;

        // control       
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridLief;
        /// <summary>
        /// Filled by ultraGridLief_refresh and bound to the supplier grid; on later refreshes it is
        /// cleared and refilled rather than replaced.
        /// </summary>
        private DataTable tblLief;

        /// <summary>
        /// Built on the first call to Auswahllisten_fuellen. Item 0 is the all/none toggle with a
        /// null key; every other item's key is a warehouse number as text.
        /// </summary>
        private UltraListView ulvLager;
        /// <summary>
        /// Counts ItemActivating calls since the list last lost focus; it starts at 0 and is reset
        /// to 0 in ulvLager_Leave.
        /// </summary>
        private int iULVcount;

        /// <summary>
        /// Both flags are taken from help each time form_show runs.
        /// </summary>
        private Boolean bBestandAbspeichernNullEintragen;
        private Boolean bSollbestandUeberschreiten;

        /// <summary>
        /// Supplies the splash position and window placement, and is hidden once this form is
        /// shown.
        /// </summary>
        public Form _formParent;
        #endregion

        #region Form Init, Shown
        /// <summary>
        /// The report folder is the part of DataPath before its last "PSQL", matched without regard
        /// to case, plus "Reports\". For example "X:\Data\psql\" becomes "X:\Data\Reports\". If
        /// DataPath has no "PSQL", LastIndexOf returns -1 and Remove throws.
        /// ultraGridLief_Initialize must follow InitializeComponent because it uses upccLief and
        /// uDropDownBtnLief, which are created there.
        /// </summary>
        public formKAWEBVSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, System.Windows.Forms.Form formParent)
        {
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            _da = new PsqlDataAdapter();

            sDataPath = DataPath;
            sReportPath = sDataPath.Remove(sDataPath.ToUpper().LastIndexOf("PSQL")) + "Reports\\";
            sPRSTART = PRSTART;

            this.help = kahelp;
            sMyWSNR = WSNR;
            _formParent = formParent;

            help.SplashScreenShow(_formParent.Location, _formParent.Size);

            help.SetWindowStateLocationSize(true, _formParent, this);

            InitializeComponent();

            ultraGridLief_Initialize();
        }
        private void formKAWEBVSQL_Load(object sender, EventArgs e)
        {
            // The splash is shown again at this form's own position. Shown closes it; when bExit
            // is set it is closed here instead, before the form closes.
            help.SplashScreenShow(Location, Size);

            if (bExit)
            {
                help.SplashScreenClose();
                Close();
            }
            else
            {

            }
        }
        private void formKAWEBVSQL_Shown(object sender, EventArgs e)
        {
            _formParent.Hide();
            help.SplashScreenClose();
        }
        /// <summary>
        /// Refreshes all data and resets all options on every call, then returns the ShowDialog
        /// result. The settings list from help must hold at least two entries: index 0 is the
        /// zero-stock flag and index 1 is the may-exceed-target-stock flag. Setting
        /// rbLiefAlle.Checked raises CheckedChanged only if the value actually changes. If it was
        /// already checked, the supplier button keeps the text "Lieferant" set just before; if not,
        /// the handler changes it to "Lieferanten".
        /// </summary>
        public DialogResult form_show()
        {
            Refresh_Kassendatum();

            List<Boolean> lBool = help.BestandAbspeichernNullEintragen_SollbestandUeberschreiten;
            bBestandAbspeichernNullEintragen = lBool[0];
            bSollbestandUeberschreiten = lBool[1];

            ulblSollbestandUeberschreiten.Text = (bSollbestandUeberschreiten ? "JA" : "NEIN");
            ulblSollbestandUeberschreiten2.Text = (bSollbestandUeberschreiten ? "-> Es werden auch jene Lager berücksichtigt, bei denen durch den Zugang der Mindest-Bestellmenge (eine ganze Einheit) der Sollbestand überschritten würde." : "-> Es werden jene Lager ignoriert, bei denen durch den Zugang der Mindest-Bestellmenge (eine ganze Einheit) der Sollbestand überschritten würde.");

            Auswahllisten_fuellen();

            uDropDownBtnLief.Text = "Lieferant";
            rbLiefAlle.Checked = true;
            cbLiefAlleGrupp.Checked = false;
            cbBestMindSoll.Checked = false;
            cbGebindeAufrunden.Checked = false;
            cbArtikelBezLang.Checked = false;
            cbVKPreis.Checked = false;
            rbAusgabeBildschirm.Checked = true;
            // Index 0 is the item whose data value is 0 (ArtikelNr), so the sort starts by article
            // number.
            uceSort.SelectedIndex = 0;

            sFaName = help.FaName;
            bAusgabe_A4 = help.AusgabeA4;

            return this.ShowDialog();
        }

        #endregion

        #region Auswahllisten

        /// <summary>
        /// Refreshes the supplier grid first, then rebuilds the warehouse list. The event handlers
        /// are attached only when the list is first created, so repeated calls do not subscribe
        /// twice; later calls just clear the items.
        /// </summary>
        private void Auswahllisten_fuellen()
        {
            ultraGridLief_refresh();

            #region Lager

            if (ulvLager == null)
            {
                ulvLager = new UltraListView();
                ulvLager.View = UltraListViewStyle.List;
                ulvLager.ViewSettingsList.MultiColumn = false;
                ulvLager.ViewSettingsList.CheckBoxStyle = CheckBoxStyle.CheckBox;
                ulvLager.ViewSettingsList.ImageSize = Size.Empty;

                ulvLager.Appearance.ForeColor = uDropDownBtnLager.Appearance.ForeColor;

                ulvLager.ItemActivating += new ItemActivatingEventHandler(ulvLager_ItemActivating);
                ulvLager.Leave += new EventHandler(ulvLager_Leave);
                ulvLager.ItemCheckStateChanged += new ItemCheckStateChangedEventHandler(ulvLager_ItemCheckStateChanged);
            }
            else
            {
                ulvLager.Items.Clear();
            }

            // Height starts at 44 for the two fixed rows and grows by 22 per warehouse read,
            // capped at 500. Three warehouses give 44 + 66 = 110.
            ulvLager.Width = uDropDownBtnLager.Width;

            ulvLager.Items.Add(null, "Alle / keine");
            ulvLager.Items.Add("0", "0 - Hauptlager");
            ulvLager.Appearance.FontData.SizeInPoints = 10;
            ulvLager.Items[0].Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
            ulvLager.Height = 44;

            // Ordered by number, so the list and the joined button caption follow ascending
            // warehouse numbers.
            sSQL = "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr";

            try
            {
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    ulvLager.Items.Add(_dr.GetValue(0).ToString(), _dr.GetValue(0).ToString() + " - " + _dr.GetValue(1).ToString());
                    ulvLager.Height = ulvLager.Height + 22;
                }
                _dr.Close();

                // After loading, everything is cleared and only item 1, the main warehouse "0", is
                // checked as the default. Changing item 1 does not cascade, because only item 0
                // drives the others.
                ulvLager.Items.SetCheckState(CheckState.Unchecked);
                ulvLager.Items[1].CheckState = CheckState.Checked;

                if (ulvLager.Height > 500) ulvLager.Height = 500;

                // Called directly so the button caption matches the default selection before the
                // popup is ever opened. With no rows from kalasql, only item 1 remains and is
                // checked, so the caption reads "Lager: Alle"; otherwise it reads "Lager: 0".
                uDropDownBtnLager_ClosedUp(uDropDownBtnLager, new EventArgs());
            }
            catch (PsqlException psqle)
            {
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.kalasql, psqle, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.kalasql, e, MessageBoxButtons.OK);
            }

            // Assigned even if the query failed, so the popup still offers the two fixed items.
            upccLager.PopupControl = ulvLager;
            uDropDownBtnLager.PopupItemProvider = upccLager;

            #endregion
        }

        /// <summary>
        /// Activation is always cancelled, so clicks only toggle check boxes. The first activation
        /// after the list gains focus or is left leaves the item unchanged, because iULVcount is
        /// still 0; every later one flips the item's check state.
        /// </summary>
        private void ulvLager_ItemActivating(object sender, ItemActivatingEventArgs e)
        {
            if (iULVcount > 0)
            {
                if (e.Item.CheckState == CheckState.Checked)
                    e.Item.CheckState = CheckState.Unchecked;
                else
                    e.Item.CheckState = CheckState.Checked;
            }

            iULVcount++;
            e.Cancel = true;
        }
        /// <summary>
        /// Only item 0 fans out: its new state is copied to every other item. Changing any other
        /// item never updates item 0, so item 0 can stay checked while some warehouses are
        /// unchecked.
        /// </summary>
        private void ulvLager_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e)
        {
            if (e.Item.Index == 0)
            {
                for (int i = 1; i < ulvLager.Items.Count; i++)
                {
                    ulvLager.Items[i].CheckState = ulvLager.Items[0].CheckState;
                }
            }
        }
        private void ulvLager_Leave(object sender, EventArgs e)
        {
            iULVcount = 0;
        }
        /// <summary>
        /// Builds the caption from items 1 onward and ignores item 0. With keys 0, 1 and 3 checked
        /// and 2 unchecked, s becomes "0, 1, 3, ", bAlle is false, and the caption reads "Lager: 0,
        /// 1, 3". If every item is checked the caption is "Lager: Alle"; if none is checked it is
        /// "Lager: Keine".
        /// </summary>
        private void uDropDownBtnLager_ClosedUp(object sender, EventArgs e)
        {
            String s = string.Empty;
            Boolean bAlle = true;
            Boolean bKeine = true;

            for (int i = 1; i < ulvLager.Items.Count; i++)
            {
                if (ulvLager.Items[i].CheckState == CheckState.Checked)
                {
                    s = s + ulvLager.Items[i].Key + ", ";
                    bKeine = false;
                }
                else
                {
                    bAlle = false;
                }
            }

            if (bKeine)
            {
                uDropDownBtnLager.Text = "Lager: Keine";
            }
            else
            {
                if (bAlle)
                {
                    uDropDownBtnLager.Text = "Lager: Alle";
                }
                else
                {
                    // Reached only when at least one item was appended, so s always ends with the
                    // two characters ", " being removed.
                    s = s.Remove(s.Length - 2);
                    uDropDownBtnLager.Text = "Lager: " + s;
                }
            }
        }
        #endregion

        #region Lieferant Popup
        /// <summary>
        /// The grid is created in code, added to the form's controls and used as the supplier
        /// popup. Its handlers are wired once here, for the whole life of the form.
        /// </summary>
        private void ultraGridLief_Initialize()
        {
            // PopupControl
            ultraGridLief = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.Controls.Add(ultraGridLief);
            ultraGridLief.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(ultraGridLief_InitializeLayout);
            ultraGridLief.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(ultraGridLief_DoubleClickRow);
            ultraGridLief.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(ultraGridLief_ClickCellButton);
            ultraGridLief.KeyDown += new KeyEventHandler(ultraGridLief_KeyDown);

            upccLief.PopupControl = ultraGridLief;
            upccLief.Opened += new EventHandler(upccLief_Opened);
            uDropDownBtnLief.PopupItemProvider = upccLief;
        }

        /// <summary>
        /// Column indexes follow the SELECT order in ultraGridLief_refresh: 0 Nr, 1 Name, 2 Name_2,
        /// and so on up to 12 OK. Only Nr, Name, Ort and OK stay visible, so reordering that SELECT
        /// changes which columns are hidden.
        /// </summary>
        private void ultraGridLief_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            ultraGridLief.Width = 650;

            ultraGridLief.Font = new Font("Microsoft Sans Serif", 10);
            e.Layout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            e.Layout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
            e.Layout.Override.ActiveRowAppearance.BackColor = Color.FromArgb(251, 230, 148);

            e.Layout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            e.Layout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            e.Layout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            e.Layout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            e.Layout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            // Together with AllowUpdate False, a click selects a whole row and cells cannot be
            // edited; only the filter row takes input.
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            e.Layout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            e.Layout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;

            e.Layout.Override.FilterOperandStyle = Infragistics.Win.UltraWinGrid.FilterOperandStyle.Combo;
            e.Layout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            e.Layout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            e.Layout.Override.FilterOperatorDropDownItems = Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.Contains
                                                                      | Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.Equals
                                                                      | Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.StartsWith
                                                                      | Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.NotEquals;
            // Rows are never selected, only activated; the supplier is chosen through the active
            // row.
            e.Layout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            e.Layout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            e.Layout.ScrollBarLook.ShowMinMaxButtons = Infragistics.Win.DefaultableBoolean.True;
            e.Layout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;

            // FilterOperatorValuesList
            e.Layout.Bands[0].Columns[0].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
            e.Layout.Bands[0].Columns[1].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains;
            e.Layout.Bands[0].Columns[2].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains;

            e.Layout.Bands[0].Columns[0].Width = 100;
            e.Layout.Bands[0].Columns[0].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

            e.Layout.Bands[0].Columns[2].Hidden = true;
            e.Layout.Bands[0].Columns[3].Hidden = true;
            e.Layout.Bands[0].Columns[5].Hidden = true;
            e.Layout.Bands[0].Columns[6].Hidden = true;
            e.Layout.Bands[0].Columns[7].Hidden = true;
            e.Layout.Bands[0].Columns[8].Hidden = true;
            e.Layout.Bands[0].Columns[9].Hidden = true;
            e.Layout.Bands[0].Columns[10].Hidden = true;
            e.Layout.Bands[0].Columns[11].Hidden = true;

            // The constant 'OK' column is drawn as a fixed-width button that is always visible;
            // clicking it picks that row's supplier through ultraGridLief_ClickCellButton.
            e.Layout.Bands[0].Columns[12].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            e.Layout.Bands[0].Columns[12].ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            e.Layout.Bands[0].Columns[12].MinWidth = 100;
            e.Layout.Bands[0].Columns[12].MaxWidth = 100;
            e.Layout.Bands[0].Columns[12].AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            e.Layout.Bands[0].Columns[12].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center;
        }
        private void ultraGridLief_DoubleClickRow(object sender, Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs e)
        {
            Lieferant_auswaehlen(e.Row);
        }
        /// <summary>
        /// Enter picks the active row. Down while the filter row is active (its Index is -1)
        /// activates the second entry in the first scroll region's visible rows. It then marks the
        /// key handled so the grid does not move again.
        /// </summary>
        private void ultraGridLief_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyValue == (int)Keys.Enter && ultraGridLief.ActiveRow != null)
            {
                 // A dummy sender is passed; ultraGridLief_DoubleClickRow only reads e.Row.
                 ultraGridLief_DoubleClickRow(new object(), new Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs(ultraGridLief.ActiveRow, Infragistics.Win.UltraWinGrid.RowArea.DataArea));
            }

            if (e.KeyValue == (int)Keys.Down && ultraGridLief.ActiveRow != null && ultraGridLief.ActiveRow.Index == -1 && ultraGridLief.Rows.VisibleRowCount > 1)
            {
                ultraGridLief.DisplayLayout.RowScrollRegions[0].VisibleRows[1].Row.Activate();
                e.Handled = true;
            }

        }
        /// <summary>
        /// The chosen supplier is kept only as the button text "Nr - Name", for example 12 and
        /// "Muster" give "12 - Muster". Closing the popup afterwards returns focus to the form.
        /// </summary>
        private void Lieferant_auswaehlen(Infragistics.Win.UltraWinGrid.UltraGridRow row)
        {
            uDropDownBtnLief.Text = row.Cells[0].Value + " - " + row.Cells[1].Value;
            uDropDownBtnLief.CloseUp();
        }
        private void ultraGridLief_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            ultraGridLief_DoubleClickRow(ultraGridLief, new Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs(e.Cell.Row, Infragistics.Win.UltraWinGrid.RowArea.DataArea));
        }

        /// <summary>
        /// Each time the popup opens, the cursor goes into the filter cell of the "Name" column,
        /// the alias set in the SELECT, so typing filters right away.
        /// </summary>
        private void upccLief_Opened(object sender, EventArgs e)
        {
            ultraGridLief.Focus();
            ultraGridLief.ActiveCell = ultraGridLief.Rows.FilterRow.Cells["Name"];
            ultraGridLief.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, false, false);
        }

        /// <summary>
        /// The CASTs give the payment term and the two flags typed INT and BIT columns in the
        /// DataTable.
        /// </summary>
        private void ultraGridLief_refresh()
        {
            try
            {
                sSQL = "SELECT lisqlnr AS Nr, RTRIM(lisqlname) AS Name, RTRIM(lisqlname2) AS Name_2"
                        + ", RTRIM(lisqlstr) AS Adresse, RTRIM(lisqlort) AS Ort"
                        + ", RTRIM(lisqltel) AS Telefon, RTRIM(lisqlfax) AS Fax, RTRIM(lisqlemail) AS Email"
                        + ", RTRIM(lisqlkunr) AS KundenNr, CAST(lisqlziel AS INT) AS Zahlungsziel, CAST(lisqldrnetto AS BIT) AS Nettoverrechnung"
                        + ", CAST(lisqlimportpfeiffer AS BIT) AS ImportLieferschein, 'OK' AS OK "
                        + "FROM " + help.DB_NameEX_LI + "kalisql" + " ORDER BY lisqlnr";

                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;

                if (tblLief == null) tblLief = new DataTable(); else tblLief.Clear();

                _da.Fill(tblLief);

                // Makes sure the last row is the catch-all supplier numbered help.MaxLieferanten.
                // A row is added when the table is empty or when its last Nr, the highest because
                // of ORDER BY, differs from that number.
                if (tblLief.Rows.Count == 0 || !(Convert.ToInt32(tblLief.Rows[tblLief.Rows.Count - 1][0]) == help.MaxLieferanten))
                {
                    tblLief.Rows.InsertAt(tblLief.NewRow(), tblLief.Rows.Count);
                    tblLief.Rows[tblLief.Rows.Count - 1][0] = help.MaxLieferanten;
                    tblLief.Rows[tblLief.Rows.Count - 1][1] = "Diverse Lieferanten";
                    tblLief.Rows[tblLief.Rows.Count - 1][2] = string.Empty;
                    tblLief.Rows[tblLief.Rows.Count - 1][3] = "OK";
                    tblLief.Rows[tblLief.Rows.Count - 1][4] = 0;
                    tblLief.Rows[tblLief.Rows.Count - 1][5] = false;
                }

                ultraGridLief.DataSource = tblLief;

                // Clears any header sort the user made and shows the indicator for ascending Nr,
                // matching the SQL order.
                ultraGridLief.DisplayLayout.Bands[0].ResetSortedColumns();
                ultraGridLief.DisplayLayout.Bands[0].Columns[0].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;

                // 50 plus 22 per row, capped at 500. Ten rows give 270; twenty-five rows would
                // give 600 and are cut to 500.
                ultraGridLief.Height = 50;
                ultraGridLief.Height = ultraGridLief.Height + (ultraGridLief.Rows.Count * 22);
                if (ultraGridLief.Height > 500) ultraGridLief.Height = 500;
            }
            catch (PsqlException psqle)
            {
                // This runs from form_show before ShowDialog, while the constructor's splash is
                // still open, so the splash is closed before the message box appears.
                help.SplashScreenClose();
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.kalasql, psqle, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                help.SplashScreenClose();
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.kalasql, e, MessageBoxButtons.OK);
            }
        }
        #endregion

        #region Event-Methoden
        /// <summary>
        /// Wired only to rbLiefAlle, so it fires both when it becomes checked and when checking
        /// rbLiefEinzeln unchecks it. Grouping by supplier is offered only for all suppliers, and
        /// the supplier button is enabled only for a single supplier.
        /// </summary>
        private void rbLiefAlle_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Checked)
            {
                cbLiefAlleGrupp.Enabled = true;
                uDropDownBtnLief.Enabled = false;
                // Resets the caption, which drops any supplier picked earlier.
                uDropDownBtnLief.Text = "Lieferanten";
            }
            else
            {
                cbLiefAlleGrupp.Checked = false;
                cbLiefAlleGrupp.Enabled = false;
                uDropDownBtnLief.Enabled = true;
            }
        }
        #endregion

        #region SONSTIGE METHODEN
        private void Refresh_Kassendatum()
        {
            dtKassendatum = help.KassendatumDateTime;
            // Shown as a two-digit day and month and a four-digit year, separated by dots.
            ulblKassendatum.Text = "Kassendatum: " + dtKassendatum.ToString("dd.MM.yyyy");
        }
        #endregion

        #region ABSCHLIESSENDE METHODEN - BUTTONS - FORM CLOSE
        private void btnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }
        /// <summary>
        /// Disposes the shared command and empties the warehouse list; the connection passed in is
        /// not closed here.
        /// </summary>
        private void formKAWEBVSQL_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (cmd != null) cmd.Dispose();
            ulvLager.Items.Clear();
        }
        #endregion
    }
}
