/*
 * Provides a modal filter dialog for statistics output, with date range, supplier, article,
 * article code, goods group, store, branch and card filters, and output to printer or screen. The
 * constructor borrows the open Pervasive connection, command and adapter from the parent form,
 * builds the popup grids and binds the Enter key. On Load the choice lists are filled from the
 * database and the defaults are set. The radio buttons switch which filters are enabled. The store
 * popup is a checkbox list whose first item checks or unchecks all others, and its button caption
 * summarises the choice when the popup closes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Layout;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;
using System.Threading;
using kalog;

namespace TELDANIA
{
  public partial class formTELDANIAstatistik : Form
  {
    /// <summary>
    /// Connection, command and adapter are the parent form's objects. Setting CommandText or
    /// Parameters here overwrites the parent's command state.
    /// </summary>
    private PsqlConnection _con;
    private string sSQL;
    private string sSQL2;
    private PsqlCommand cmd;
    private PsqlDataAdapter _da;
    private DataSet _ds;
    /// <summary>
    /// One reader field serves every query in Auswahllisten_fuellen. Each reader must be closed
    /// before the next ExecuteReader on the same command.
    /// </summary>
    private PsqlDataReader _dr;
    private DataRow row2;
    private DataRow row3;
    private Stimulsoft.Report.StiReport rpt;

    private string sFileName;
    private string sProtokollArt;
    private string sFilterKriterien;
    private string sFilterWerte;
    private bool bBindestrich;
    private string sLief;
    private string[] sArrayLief;
    private int[,] iArrayLief;
    private string sArtikel;
    private string[] sArrayArtikel;
    private int[,] iArrayArtikel;
    private string sArtikelKZ;
    private string[] sArrayArtikelKZ;
    private string[,] sArrayArtikelKZ2;
    private string sWG;
    private string[] sArrayWG;
    private int[,] iArrayWG;
    /// <summary>
    /// Both separators are read once, from the culture of the thread that creates the form.
    /// </summary>
    private string sDecSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
    private string sGroupSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;
    private string sMessageFormat;
    private bool bProBetriebEnabled;
    private int iBetriebNr;
    private bool bExit;
    private DateTime dtKassendatum;
    public static string sMyWSNR;
    private string sFaName;
    private bool bAusgabe_A4;
    private Point splash2location;
    private UltraListView ulvLager;
    /// <summary>
    /// Counts item activations in the store list since it last lost focus. ulvLager_ItemActivating
    /// ignores the first one for toggling.
    /// </summary>
    private int iULVcount;
    private DataTable tblLief;
    private DataTable tblArtikel;
    private DataSet _dsKarten;
    private UltraGrid ultraGridLief;
    private UltraGrid ultraGridArtikel;
    private UltraGrid ultraGridKarten;
    private List<string> sListKarten;
    private List<string> sListKarten2;
    private bool bAlleKarten;
    private bool bKeineKarten;
    private ToolTip tooltipLager;
    private ToolTip tooltipKarten;
    private ToolTip tooltipBetriebe;
    private Form _form;
    private formTELDANIA _formKawe;
    private bool bAlreadyFocused = false;

    private UltraLabel ultraLabel3;
    private UltraDateTimeEditor udtDatumVon;
    private UltraDateTimeEditor udtDatumBis;
    private UltraCheckEditor ucbRgBezahlt;
    private UltraLabel ulblKassendatum;
    private UltraGroupBox uGroupBox1;
    private UltraPopupControlContainer upccKarten;
    private UltraPopupControlContainer upccLief;
    private UltraGroupBox uGroupBoxAusgabe;
    private Label lblAusgabe;
    private RadioButton rbAusgabeDrucker;
    private RadioButton rbAusgabeBildschirm;
    private Panel panel1;
    private PictureBox pictureBox13;
    private UltraLabel ultraLabel6;
    private TextBox tbWG;
    private UltraComboEditor uceWG;
    private PictureBox pictureBox14;
    private UltraDropDownButton uDropDownBtnArtikel;
    private UltraLabel ultraLabel4;
    private TextBox tbArtikel;
    private PictureBox pictureBox17;
    private UltraLabel ultraLabel15;
    private TextBox tbArtikelKZ;
    private UltraCheckEditor ucbKarten;
    private UltraDropDownButton uDropDownBtnKarten;
    private UltraCheckEditor ucbRgOffen;
    private UltraPopupControlContainer upccArtikel;
    private SaveFileDialog saveFileDialog1;
    private RadioButton rbEingangLieferant;
    private RadioButton rbBelegeWG;
    private RadioButton rbLieferantArtikel;
    private UltraComboEditor uceBetriebAuf;
    private UltraComboEditor uceBetriebVon;
    private UltraCheckEditor ucbLagerGrupp;
    private UltraDropDownButton uDropDownBtnLager;
    private UltraPopupControlContainer upccLager;
    private GroupBox groupBoxArtikelBez;
    private RadioButton rbArbezHist;
    private RadioButton rbArbezArtikelstamm;
    private UltraLabel ultraLabel8;
    private TextBox tbLief;
    private UltraDropDownButton uDropDownBtnLief;
    private PictureBox pictureBox1;
    private Button btnAusgabe;
    private Button btnSchliessen;
    private UltraComboEditor uceLagerAuf;
    private UltraComboEditor uceLagerVon;
    private UltraCheckEditor ucbLieferantArtikelKomp;
    private RadioButton rbArtikelKomp;
    private UltraComboEditor uceUmbuInternKomp;
    private GroupBox groupBox2;
    private GroupBox groupBox1;
    private RadioButton rbWareneingaenge;
    private RadioButton rbUmbuExtern;
    private RadioButton rbUmbuIntern;
    private UltraLabel ultraLabel1;
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Parent location and size are copied so the dialog opens over the parent window. The grid
    /// setup must follow InitializeComponent because it uses the designer-created popup containers.
    /// </summary>
    public formTELDANIAstatistik(Form form, formTELDANIA formKawe)
    {
      this._form = form;
      this._formKawe = formKawe;
      // These are the parent's objects, not copies of them, so queries run here share the parent's
      // connection and command.
      this._con = this._formKawe._con;
      this.cmd = this._formKawe.cmd;
      this._da = this._formKawe._da;
      this._ds = new DataSet();
      this.tblLief = new DataTable();
      this.tblArtikel = new DataTable();
      this._dsKarten = new DataSet();

      this.Location = this._formKawe.Location;
      this.Size = this._formKawe.Size;

      this.InitializeComponent();

      this.ultraGridLief_Initialize();
      this.ultraGridArtikel_Initialize();
      this.ultraGridKarten_Initialize();

      this.sListKarten = new List<string>();
      this.sListKarten2 = new List<string>();

      this.tooltipLager = new ToolTip();
      this.tooltipBetriebe = new ToolTip();
      this.tooltipKarten = new ToolTip();

      // Only controls that exist at this point are wired. The three grids added above sit directly
      // on the form, so KeyDownEvent never reaches them.
      this.KeyDownEvent();
      
      this.sMessageFormat = "Die Eingabezeichenfolge hat das falsche Format!";
    }

    /// <summary>
    /// Converts the group box's Location from this form's client coordinates to screen coordinates,
    /// then adds a fixed offset, so the splash appears over the output area.
    /// </summary>
    private void ShowSplashScreen2()
    {
      this.splash2location.X = this.PointToScreen(this.uGroupBoxAusgabe.Location).X + 142;
      this.splash2location.Y = this.PointToScreen(this.uGroupBoxAusgabe.Location).Y + 57;
      formTELDANIA.help.ShowSplashScreen2(this.splash2location);
    }

    private void CloseSplashScreen2()
    {
      formTELDANIA.help.CloseSplashScreen2();
    }

    /// <summary>
    /// If bExit is set, the form closes before any list is filled or any default is applied.
    /// </summary>
    private void formTELDANIAstatistik_Load(object sender, EventArgs e)
    {
      
      if (bExit)
      {
        this.Close();
        return;
      }
      this.Standardeinstellungen_laden();
    }

    /// <summary>
    /// Hides the parent once the dialog is visible and puts the cursor in the start date.
    /// </summary>
    private void formTELDANIAstatistik_Shown(object sender, EventArgs e)
    {
      this._formKawe.Hide();
      this.udtDatumVon.Focus();
    }

    /// <summary>
    /// ShowDialog blocks the caller until the dialog closes and returns its result.
    /// </summary>
    public DialogResult form_Show()
    {
      return this.ShowDialog();
    }

    /// <summary>
    /// Walks only two levels. It wires the children of top-level UltraGroupBoxes and of
    /// UltraGroupBoxes inside top-level Panels. Controls placed directly on the form or a panel, or
    /// nested deeper, get no Enter handler.
    /// </summary>
    private void KeyDownEvent()
    {
      foreach (Control control1 in (ArrangedElementCollection)this.Controls)
      {
        if (control1 is Panel)
        {
          foreach (Control control2 in (ArrangedElementCollection)control1.Controls)
          {
            if (control2 is UltraGroupBox)
            {
              foreach (Control control3 in (ArrangedElementCollection)control2.Controls)
                control3.KeyDown += new KeyEventHandler(this.control_KeyDown);
            }
          }
        }
        if (control1 is UltraGroupBox)
        {
          foreach (Control control2 in (ArrangedElementCollection)control1.Controls)
            control2.KeyDown += new KeyEventHandler(this.control_KeyDown);
        }
      }
    }

    /// <summary>
    /// Enter in any wired control starts output exactly like the button, with the control passed as
    /// sender.
    /// </summary>
    private void control_KeyDown(object sender, KeyEventArgs e)
    {
      if (e.KeyValue != (int)Keys.Enter)
        return;
      this.btnAusgabe_Click(sender, new EventArgs());
    }

    /// <summary>
    /// The lists must be filled first. bProBetriebEnabled depends on how many entries uceBetriebVon
    /// ends up with.
    /// </summary>
    private void Standardeinstellungen_laden()
    {
      this.Auswahllisten_fuellen();
      this.Refresh_Kassendatum(false);
      this.sFaName = formTELDANIA.help.FaName;
      this.bAusgabe_A4 = formTELDANIA.help.AusgabeA4;
      // Count > 1 means at least one branch row was read besides the "Alle Betriebe" entry. Two
      // branches give Count 3, so true if Filialverwaltung is on. A failed branch query leaves
      // Count 1, so false.
      this.bProBetriebEnabled = formTELDANIA.help.Filialverwaltung && this.uceBetriebVon.Items.Count > 1;

      this.tbLief.Text = string.Empty;
      this.tbArtikel.Text = string.Empty;
      this.tbArtikelKZ.Text = string.Empty;
      this.tbWG.Text = string.Empty;

      // Calling the close handler directly sets the caption from the current check state. After
      // the fill, every store is checked, so the caption reads "Lager: Alle".
      this.uDropDownBtnLager_ClosedUp(this.uDropDownBtnLager, new EventArgs());
      this.uDropDownBtnKarten_ClosedUp(this.uDropDownBtnKarten, new EventArgs());

      this.ucbLagerGrupp.Checked = false;
      
      this.rbWareneingaenge.Checked = true;

      // External transfers can only be chosen when per-branch handling is active.
      this.rbUmbuExtern.Enabled = this.bProBetriebEnabled;

      this.rbArtikelKomp.Checked = true;

      this.rbArbezArtikelstamm.Checked = true;

      this.rbArtikelKomp.Checked = true;
      this.ucbLieferantArtikelKomp.Checked = false;

      // Branch number 0 stands for "no branch assignment" when per-branch handling is off.
      if (this.bProBetriebEnabled)
        this.iBetriebNr = formTELDANIA.help.Betriebszuordnung;
      else
        this.iBetriebNr = 0;

      this.uceUmbuInternKomp.SelectedIndex = 0;

      this.ucbKarten.Checked = true;

      this.rbAusgabeBildschirm.Checked = true;

      this.ucbRgOffen.Checked = true;
      this.ucbRgBezahlt.Checked = true;
    }

    /// <summary>
    /// With NurLabel true, only the label is refreshed. Otherwise both date editors are also reset
    /// to the cash date, which gives a one-day range.
    /// </summary>
    private void Refresh_Kassendatum(bool NurLabel)
    {
      this.dtKassendatum = formTELDANIA.help.KassendatumDateTime;
      // The label shows the cash date as day.month.four-digit year, regardless of culture.
      this.ulblKassendatum.Text = "Kassendatum: " + this.dtKassendatum.ToString("dd.MM.yyyy");
      if (NurLabel)
        return;
      this.udtDatumVon.DateTime = this.dtKassendatum;
      this.udtDatumBis.DateTime = this.udtDatumVon.DateTime;
    }

    /// <summary>
    /// Refreshes the three popup grids, then reads goods groups, branches and stores in turn. A
    /// failed query shows a message box and the method carries on with the next list.
    /// </summary>
    private void Auswahllisten_fuellen()
    {
      this.ultraGridLief_refresh();
      this.ultraGridArtikel_refresh();
      this.ultraGridKarten_refresh();

      this.uceWG.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndDataValue;
      this.uceWG.DropDownListWidth = -1;
      // Goods groups and stores are read from tables with the DB_NameEX_AR prefix. The branch
      // table below is read without it.
      this.sSQL = "SELECT wgnr, RTRIM(wgbez), wgmwkz FROM " + formTELDANIA.help.DB_NameEX_AR + "kawgsql ORDER BY wgnr";
      try
      {
        this.cmd.CommandText = this.sSQL;
        this.cmd.Parameters.Clear();
        this._dr = this.cmd.ExecuteReader();
        // Each item keeps wgnr as its value and shows "number - name (MwSt code)".
        while (this._dr.Read())
          this.uceWG.Items.Add(this._dr.GetValue(0), this._dr.GetValue(0).ToString() + " - " + this._dr.GetValue(1).ToString() + " (MwSt " + this._dr.GetValue(2).ToString() + ")");
        this._dr.Close();
      }
      catch (PsqlException ex)
      {
        formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.besql, (Exception) ex, MessageBoxButtons.OK);
      }
      catch (Exception ex)
      {
        formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.besql, ex, MessageBoxButtons.OK);
      }
      // The empty-string "Alle Betriebe" entry is index 0. rbUmbuExtern_CheckedChanged selects it
      // through SelectedIndex 0.
      this.uceBetriebVon.Items.Add(string.Empty, "Alle Betriebe");
      this.uceBetriebAuf.Items.Add(string.Empty, "Alle Betriebe");
      this.sSQL = "SELECT besqlnr, RTRIM(besqlbez) FROM kabesql ORDER BY besqlnr";
      try
      {
        this.cmd.CommandText = this.sSQL;
        this.cmd.Parameters.Clear();
        this._dr = this.cmd.ExecuteReader();
        while (this._dr.Read())
        {
          // Branch keys are stored as strings. The store combos below keep the reader's raw value
          // and an int 0 for the main store, so value checks must allow for the type.
          this.uceBetriebVon.Items.Add(this._dr.GetValue(0).ToString(), this._dr.GetValue(0).ToString() + " - " + this._dr.GetValue(1).ToString());
          this.uceBetriebAuf.Items.Add(this._dr.GetValue(0).ToString(), this._dr.GetValue(0).ToString() + " - " + this._dr.GetValue(1).ToString());
        }
        // A null value leaves no branch selected until rbUmbuExtern is checked.
        this.uceBetriebVon.Value = null;
        this.uceBetriebAuf.Value = null;
      }
      catch (PsqlException ex)
      {
        formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.besql, (Exception) ex, MessageBoxButtons.OK);
      }
      catch (Exception ex)
      {
        formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.besql, ex, MessageBoxButtons.OK);
      }
      finally
      {
        this._dr.Close();
      }

      // The list is created only once. Its event handlers and the store combo display settings are
      // attached only on creation, so later calls just clear and refill the items.
      if (this.ulvLager == null)
      {
        this.ulvLager = new UltraListView();
        this.ulvLager.View = UltraListViewStyle.List;
        this.ulvLager.ViewSettingsList.MultiColumn = false;
        this.ulvLager.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
        this.ulvLager.ViewSettingsList.ImageSize = System.Drawing.Size.Empty;
        this.ulvLager.Appearance.ForeColor = this.uDropDownBtnLager.Appearance.ForeColor;
        this.ulvLager.ItemActivating += new ItemActivatingEventHandler(this.ulvLager_ItemActivating);
        this.ulvLager.Leave += new EventHandler(this.ulvLager_Leave);
        this.ulvLager.ItemCheckStateChanged += new ItemCheckStateChangedEventHandler(this.ulvLager_ItemCheckStateChanged);

        this.uceLagerVon.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndDataValue;
        this.uceLagerVon.DropDownListWidth = -1;
        this.uceLagerAuf.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndDataValue;
        this.uceLagerAuf.DropDownListWidth = -1;
      }
      else
      {
        this.ulvLager.Items.Clear();
      }

      this.ulvLager.Width = this.uDropDownBtnLager.Width;
      // Item 0, with a null key, is the master "all / none" switch, and item 1 is the main store.
      // Store rows from the database start at index 2, and the code relies on this in
      // ulvLager_ItemCheckStateChanged and uDropDownBtnLager_ClosedUp.
      this.ulvLager.Items.Add(null, "Alle / keine");
      this.ulvLager.Items.Add("0", "0 - Hauptlager");

      this.ulvLager.Appearance.FontData.SizeInPoints = 10.0f;
      this.ulvLager.Items[0].Appearance.FontData.Bold = DefaultableBoolean.True;

      // 44 is room for the two fixed items at 22 each, and each store row adds 22. For example, 5
      // stores give 44 + 110 = 154. 21 stores would give 506, which is capped at 500 below.
      this.ulvLager.Height = 44;

      this.uceLagerVon.Items.Add(string.Empty, "Alle Lager");
      this.uceLagerVon.Items.Add(0, "0 - Hauptlager");
      this.uceLagerAuf.Items.Add(string.Empty, "Alle Lager");
      this.uceLagerAuf.Items.Add(0, "0 - Hauptlager");
      this.sSQL = "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + formTELDANIA.help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr";
      try
      {
        this.cmd.CommandText = this.sSQL;
        this.cmd.Parameters.Clear();
        this._dr = this.cmd.ExecuteReader();
        while (this._dr.Read())
        {
          this.ulvLager.Items.Add(this._dr.GetValue(0).ToString(), this._dr.GetValue(0).ToString() + " - " + this._dr.GetValue(1).ToString());
          this.ulvLager.Height += 22;
          this.uceLagerVon.Items.Add(this._dr.GetValue(0), this._dr.GetValue(0).ToString() + " - " + this._dr.GetValue(1).ToString());
          this.uceLagerAuf.Items.Add(this._dr.GetValue(0), this._dr.GetValue(0).ToString() + " - " + this._dr.GetValue(1).ToString());
        }
        this._dr.Close();
        // All items start checked, including the master item, so the default selection is every
        // store.
        this.ulvLager.Items.SetCheckState(CheckState.Checked);
        if (this.ulvLager.Height > 500)
          this.ulvLager.Height = 500;

        this.uceLagerVon.Value = null;
        this.uceLagerAuf.Value = null;
      }
      catch (PsqlException ex)
      {
        formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.lasql, (Exception) ex, MessageBoxButtons.OK);
      }
      catch (Exception ex)
      {
        formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.lasql, ex, MessageBoxButtons.OK);
      }
      // The popup is attached after the query even if it failed, so the list still offers the two
      // fixed items.
      this.upccLager.PopupControl = this.ulvLager;
      this.uDropDownBtnLager.PopupItemProvider = this.upccLager;
    }

    /// <summary>
    /// The first activation after the list gains focus is only counted. Later activations flip the
    /// check state. Cancel suppresses the list's own activation handling, so a click toggles the
    /// checkbox and nothing else. For example, the first click after opening changes nothing, and
    /// the second one checks or unchecks.
    /// </summary>
    private void ulvLager_ItemActivating(object sender, ItemActivatingEventArgs e)
    {
      if (this.iULVcount > 0)
      {
        if (e.Item.CheckState == CheckState.Checked)
          e.Item.CheckState = CheckState.Unchecked;
        else
          e.Item.CheckState = CheckState.Checked;
      }
      ++this.iULVcount;
      e.Cancel = true;
    }

    /// <summary>
    /// Only changes to item 0 spread to the others. Setting items 1 and up raises this handler
    /// again with a nonzero index, which returns at once, so there is no recursion. Unchecking a
    /// single store does not update item 0.
    /// </summary>
    private void ulvLager_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e)
    {
      if (e.Item.Index != 0)
        return;
      for (int index = 1; index < this.ulvLager.Items.Count; ++index)
        this.ulvLager.Items[index].CheckState = this.ulvLager.Items[0].CheckState;
    }

    /// <summary>
    /// Resetting here makes the next visit to the list again swallow its first activation.
    /// </summary>
    private void ulvLager_Leave(object sender, EventArgs e)
    {
      this.iULVcount = 0;
    }

    private void uDropDownBtnLager_ClosedUp(object sender, EventArgs e)
    {
      string str = string.Empty;
      bool bAlle = true;
      bool bKeine = true;
      // Starts at 1 to skip "Alle / keine". bAlle stays true only if every store is checked, and
      // bKeine stays true only if none is. Item 1 ("0 - Hauptlager") is always present, so the loop
      // runs at least once.
      for (int index = 1; index < this.ulvLager.Items.Count; ++index)
      {
        if (this.ulvLager.Items[index].CheckState == CheckState.Checked)
        {
          // Keys are joined as "key, ". For example, stores 0 and 3 checked out of 0, 3 and 5
          // build "0, 3, ", which ends up as "Lager: 0, 3".
          str = str + this.ulvLager.Items[index].Key + ", ";
          bKeine = false;
        }
        else
          bAlle = false;
      }
      if (bKeine)
      {
        this.uDropDownBtnLager.Text = "Lager: Keine";
      }
      else if (bAlle)
      {
        this.uDropDownBtnLager.Text = "Lager: Alle";
      }
      else
      {
        // Removing the last two characters is always valid here. If bKeine is false, at least one
        // key with its trailing ", " was appended.
        this.uDropDownBtnLager.Text = "Lager: " + str.Remove(str.Length - 2);
      }
      // The tooltip repeats the caption, so a long store list can still be read in full.
      this.tooltipLager.SetToolTip(this.uDropDownBtnLager, this.uDropDownBtnLager.Text);
    }

    /// <summary>
    /// Internal transfer turns on the from/to store combos and the comparison choice, and hides
    /// groupBox2. The multi-store selection is forced to "all" and locked, and the supplier filter
    /// is cleared and locked.
    /// </summary>
    private void rbUmbuIntern_CheckedChanged(object sender, EventArgs e)
    {
      this.uceLagerVon.Enabled = this.rbUmbuIntern.Checked;
      this.uceLagerAuf.Enabled = this.rbUmbuIntern.Checked;
      this.uceUmbuInternKomp.Enabled = this.rbUmbuIntern.Checked;
      this.groupBox2.Visible = !this.rbUmbuIntern.Checked;
      if (this.rbUmbuIntern.Checked)
      {
        this.uceLagerVon.SelectedIndex = 0;
        this.uceLagerAuf.SelectedIndex = 0;
        this.tbLief.Text = string.Empty;
        this.tbLief.Enabled = false;
        this.ulvLager.Items.SetCheckState(CheckState.Checked);
        this.ucbLagerGrupp.Checked = false;
        // The caption is set directly instead of calling the close handler. This text matches the
        // all-checked state set just above.
        this.uDropDownBtnLager.Text = "Lager: Alle";
        this.uDropDownBtnLager.Enabled = false;
        this.ucbLagerGrupp.Enabled = false;
      }
      else
      {
        this.tbLief.Enabled = true;
        // Leaving internal transfer clears the from/to store choice rather than keeping the last
        // selection.
        this.uceLagerVon.Value = null;
        this.uceLagerAuf.Value = null;
        this.uDropDownBtnLager.Enabled = true;
        this.ucbLagerGrupp.Enabled = true;
      }
    }

    /// <summary>
    /// External transfer enables the branch combos, starting at "Alle Betriebe". Otherwise they are
    /// cleared to no selection.
    /// </summary>
    private void rbUmbuExtern_CheckedChanged(object sender, EventArgs e)
    {
      this.uceBetriebVon.Enabled = this.rbUmbuExtern.Checked;
      this.uceBetriebAuf.Enabled = this.rbUmbuExtern.Checked;
      if (this.rbUmbuExtern.Checked)
      {
        this.uceBetriebVon.SelectedIndex = 0;
        this.uceBetriebAuf.SelectedIndex = 0;
      }
      else
      {
        this.uceBetriebVon.Value = null;
        this.uceBetriebAuf.Value = null;
      }
    }

    private void rbLieferantArtikel_CheckedChanged(object sender, EventArgs e)
    {
      // The comparison checkbox only applies to the supplier/article evaluation.
      this.ucbLieferantArtikelKomp.Enabled = this.rbLieferantArtikel.Checked;
    }

    /// <summary>
    /// The supplier grid is created in code and added to the form, then used as the popup content
    /// of the supplier drop-down button. Handlers are attached before any data is bound, so
    /// InitializeLayout runs when a data source is set.
    /// </summary>
    private void ultraGridLief_Initialize()
    {
      this.ultraGridLief = new UltraGrid();
      this.Controls.Add(this.ultraGridLief);
      this.ultraGridLief.InitializeLayout += new InitializeLayoutEventHandler(this.ultraGridLief_InitializeLayout);
      this.ultraGridLief.DoubleClickRow += new DoubleClickRowEventHandler(this.ultraGridLief_DoubleClickRow);
      this.ultraGridLief.ClickCellButton += new CellEventHandler(this.ultraGridLief_ClickCellButton);
      this.ultraGridLief.KeyDown += new KeyEventHandler(this.ultraGridLief_KeyDown);

      this.upccLief.PopupControl = this.ultraGridLief;
      this.upccLief.Opened += new EventHandler(this.upccLief_Opened);
      this.uDropDownBtnLief.PopupItemProvider = this.upccLief;
    }

    /// <summary>
    /// Expects the bound data to have the columns "Nr" and "Name" in band 0. The grid is read-only,
    /// a click selects the row, and a filter row allows narrowing by number (&gt;=) or name
    /// (contains).
    /// </summary>
    private void ultraGridLief_InitializeLayout(object sender, InitializeLayoutEventArgs e)
    {
      this.ultraGridLief.Size = new System.Drawing.Size(550, 500);
      this.ultraGridLief.Font = new System.Drawing.Font("Microsoft Sans Serif", 10f);
      e.Layout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
      e.Layout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
      e.Layout.Override.ActiveRowAppearance.BackColor = Color.FromArgb(251, 230, 148);
      e.Layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
      e.Layout.Override.AllowAddNew = AllowAddNew.No;
      e.Layout.Override.AllowColMoving = AllowColMoving.NotAllowed;
      e.Layout.Override.AllowColSwapping = AllowColSwapping.NotAllowed;
      e.Layout.Override.AllowDelete = DefaultableBoolean.False;
      e.Layout.Override.AllowUpdate = DefaultableBoolean.False;
      e.Layout.Override.CellClickAction = CellClickAction.RowSelect;
      e.Layout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
      e.Layout.Override.CellMultiLine = DefaultableBoolean.False;
      e.Layout.Override.FilterOperandStyle = FilterOperandStyle.Edit;
      e.Layout.Override.FilterUIType = FilterUIType.FilterRow;
      e.Layout.Override.RowSelectors = DefaultableBoolean.True;
      e.Layout.Override.FilterOperatorDropDownItems = FilterOperatorDropDownItems.Equals | FilterOperatorDropDownItems.LessThanOrEqualTo | FilterOperatorDropDownItems.GreaterThanOrEqualTo | FilterOperatorDropDownItems.StartsWith | FilterOperatorDropDownItems.Contains;
      e.Layout.Override.SelectTypeRow = SelectType.None;
      e.Layout.ScrollBounds = ScrollBounds.ScrollToLastItem;
      e.Layout.ScrollBarLook.ShowMinMaxButtons = DefaultableBoolean.True;
      e.Layout.ScrollStyle = ScrollStyle.Immediate;
      e.Layout.Bands[0].Columns["Nr"].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.GreaterThanOrEqualTo;
      e.Layout.Bands[0].Columns["Nr"].Width = 50;
      e.Layout.Bands[0].Columns["Nr"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
      e.Layout.Bands[0].Columns["Name"].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains;
    }

    private void ultraGridLief_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
    {
      // A comma is added only when the field is non-empty and does not already end in "," or "-".
      // This lets ranges be completed. For example, "5" and row 12 give "5,12", while "5-" and row
      // 12 give "5-12".
      this.tbLief.Text = this.tbLief.Text.Trim();
      if (this.tbLief.Text != string.Empty && !this.tbLief.Text.Trim().EndsWith(",") && !this.tbLief.Text.Trim().EndsWith("-"))
        this.tbLief.Text += ",";
      this.tbLief.Text += e.Row.Cells["Nr"].Value;
    }

    private void ultraGridLief_ClickCellButton(object sender, CellEventArgs e)
    {
      // A cell button click reuses the double-click logic for that cell's row.
      this.ultraGridLief_DoubleClickRow(this.ultraGridLief, new DoubleClickRowEventArgs(e.Cell.Row, RowArea.PreRowScrollRegion));
    }

    private void ultraGridLief_KeyDown(object sender, KeyEventArgs e)
    {
      // Enter on the active row appends its number, just like a double-click.
      if (e.KeyValue == (int)Keys.Enter && this.ultraGridLief.ActiveRow != null)
        this.ultraGridLief_DoubleClickRow(new object(), new DoubleClickRowEventArgs(this.ultraGridLief.ActiveRow, RowArea.PreRowScrollRegion));
      // Down from a row whose Index is -1, which is not a data row, jumps to the second visible
      // row of the first scroll region. VisibleRowCount > 1 ensures that row exists.
      if (e.KeyValue != (int)Keys.Down || this.ultraGridLief.ActiveRow == null || this.ultraGridLief.ActiveRow.Index != -1 || this.ultraGridLief.Rows.VisibleRowCount <= 1)
        return;
      this.ultraGridLief.DisplayLayout.RowScrollRegions[0].VisibleRows[1].Row.Activate();
      // Marks the key as handled so the grid does not move the selection a second time.
      e.Handled = true;
    }
  }
}
