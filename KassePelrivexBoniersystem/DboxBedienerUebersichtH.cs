/*
 * Shows the register's staff list in a touch-sized dialog and reports the result to the register
 * through KassePelrivexFilePCOM.WriteKasseFile. It writes "OK" with the formatted staff number, or
 * "C" on cancel or on a setup failure. clsKedispDaten fills the list from the device's KasseList,
 * and each selection change stores the item's Tag in bedSelection, which OK and double-click later
 * write. The side buttons scroll the list by sending keystrokes to it. The form closes only after
 * a handler sets isClosingOK, and the lock timer paused in the constructor is restarted on an
 * accepted close.
 */
namespace KassePelrivexBoniersystem
{
    using Klik.Windows.Forms.SizeLib.v3;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Text;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    /// <summary>
    /// Staff picker that reports the chosen staff number or "C" to the register through its
    /// exchange file and pauses the lock timer while open.
    /// </summary>
    public class DboxBedienerUebersichtH : Form
    {
        /// <summary>
        /// Holds the staff number parsed from the Tag of the item whose selection changed last. It
        /// starts at 0, which OK treats as no choice.
        /// </summary>
        private int bedSelection;
        private Button btnCancel;
        private Button btnDwn;
        private Button btnMoveNext;
        private Button btnMovePrev;
        private Button btnOK;
        private Button btnPageDown;
        private Button btnPageUp;
        private Button btnUp;
        private IContainer components = null;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        private ColumnHeader columnHeader5;
        /// <summary>
        /// A one-shot permit that FormClosing checks and clears. Cancel, OK, double-click and the
        /// constructor's failure path set it.
        /// </summary>
        private bool isClosingOK = false;
        private ListView lstBediener;
        /// <summary>
        /// Device whose KasseDaten supplies position, full-screen flag, lock timer and staff list.
        /// It is still null if InitializeComponent threw before the assignment.
        /// </summary>
        private PelrivexKasseDevice _MKD;
        private SLResizer slResizer1;

        public DboxBedienerUebersichtH(PelrivexKasseDevice mkd)
        {
            try
            {
                this.InitializeComponent();
                this._MKD = mkd;
                this._MKD.KasseDaten.FormBringToFront = this;
                base.Location = new Point(this._MKD.KasseDaten.Xpos, this._MKD.KasseDaten.Ypos);
                if (this._MKD.KasseDaten.SchlossAktiviert)
                {
                    this._MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                }
                base.BackColor = clsVariablen.FormBackColor;
                this.lstBediener.BackColor = Color.WhiteSmoke;
                this.lstBediener.Items.Clear();
                // The field is replaced by the control that KeDispListView returns. The handlers
                // wired in InitializeComponent stay in effect only if that is the same instance.
                this.lstBediener = new clsKedispDaten(this.lstBediener, mkd.KasseDaten.KasseList).KeDispListView;
                // Throws if the list came back empty, which ends in the catch below.
                this.lstBediener.TopItem.Selected = true;
                if (mkd.KasseDaten.Vollbild)
                {
                    base.WindowState = FormWindowState.Maximized;
                }
                else
                {
                    base.WindowState = FormWindowState.Normal;
                }
                base.Location = new Point(this._MKD.KasseDaten.Xpos, this._MKD.KasseDaten.Ypos);
            }
            catch (Exception exception)
            {
                new clsLogException(exception, clsVariablen.Workstation);
                // On any setup failure the register still gets the cancel code, and the flag lets
                // the close pass FormClosing.
                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
                // The null check covers a failure inside InitializeComponent, which happens before
                // _MKD is assigned.
                if ((this._MKD != null) && this._MKD.KasseDaten.SchlossAktiviert)
                {
                    this._MKD.KasseDaten.TmSchlossTimer.Enabled = true;
                }
                this.isClosingOK = true;
                base.Close();
            }
        }

        /// <summary>
        /// btnCancel is also the form's CancelButton, so pressing Escape runs this handler and
        /// writes "C" as well.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
            this.isClosingOK = true;
            base.Close();
        }

        private void btnDwn_Click(object sender, EventArgs e)
        {
            // SendKeys goes to the focused control, so the list takes focus before each simulated
            // key.
            this.lstBediener.Focus();
            SendKeys.Send("{END}");
        }

        private void btnMoveNext_Click(object sender, EventArgs e)
        {
            this.lstBediener.Focus();
            SendKeys.Send("{DOWN}");
        }

        private void btnMovePrev_Click(object sender, EventArgs e)
        {
            this.lstBediener.Focus();
            SendKeys.Send("{UP}");
        }

        /// <summary>
        /// btnOK is the AcceptButton, so Enter runs the same check. For example, selecting a row
        /// whose Tag is "12" sets bedSelection to 12, which is passed through
        /// GetBedienerFormatedInteger before it is written.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (this.lstBediener.SelectedItems.Count > 0)
            {
                // Staff number 0 counts as no selection: a message is shown and the dialog stays
                // open, as it does when nothing is selected.
                if (this.bedSelection == 0)
                {
                    MessageBox.Show("Sie haben keinen Bediener ausgewählt");
                    return;
                }
                else
                {
                    KassePelrivexFilePCOM.WriteKasseFile("OK", clsHelpFunc.GetBedienerFormatedInteger(this.bedSelection), clsVariablen.Workstation);
                }
                this.isClosingOK = true;
                base.Close();
            }
            else
            {
                new frmShowMessageBoxH("Sie haben keinen Bediener ausgewählt").ShowDialog();
            }
        }

        private void btnPageDown_Click(object sender, EventArgs e)
        {
            this.lstBediener.Focus();
            SendKeys.Send("{PGDN}");
        }

        private void btnPageUp_Click(object sender, EventArgs e)
        {
            this.lstBediener.Focus();
            SendKeys.Send("{PGUP}");
        }

        private void btnUp_Click(object sender, EventArgs e)
        {
            this.lstBediener.Focus();
            // btnUp sends HOME and btnDwn sends END, so despite their names these two buttons jump
            // to the first and last row.
            SendKeys.Send("{HOME}");
        }

        private void DboxBedienerUebersicht_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing is allowed only after a handler has set isClosingOK, so any other close
            // request leaves the dialog open and nothing is written to the exchange file.
            if (!this.isClosingOK)
            {
                e.Cancel = true;
            }
            else if (this._MKD.KasseDaten.SchlossAktiviert)
            {
                // Restarts the lock timer paused in the constructor, and only on an accepted
                // close.
                this._MKD.KasseDaten.TmSchlossTimer.Enabled = true;
            }
            // Reset after every attempt, so each later close must set the flag again.
            this.isClosingOK = false;
        }

        /// <summary>
        /// Repeats the constructor's window-state and position setup once the form is actually
        /// displayed.
        /// </summary>
        private void DboxBedienerUebersicht_Shown(object sender, EventArgs e)
        {
            if (this._MKD.KasseDaten.Vollbild)
            {
                base.WindowState = FormWindowState.Maximized;
            }
            else
            {
                base.WindowState = FormWindowState.Normal;
            }
            base.Location = new Point(this._MKD.KasseDaten.Xpos, this._MKD.KasseDaten.Ypos);
            // Cleared on show so no earlier flag lets the dialog close.
            this.isClosingOK = false;
            base.BringToFront();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Registers the OK, cancel and list controls (the list with ResizeFont off) with
        /// slResizer1, against a start size equal to ClientSize. The six scroll buttons are not
        /// registered. ControlBox is off, so the title bar offers no close button.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            SLControl host = new SLControl();
            SLControl ctrl = new SLControl();
            SLControl ctrl2 = new SLControl();
            SLControl ctrl3 = new SLControl();
            ComponentResourceManager manager = new ComponentResourceManager(typeof(DboxBedienerUebersichtH));
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.lstBediener = new ListView();
            this.columnHeader1 = new ColumnHeader();
            this.columnHeader2 = new ColumnHeader();
            this.columnHeader3 = new ColumnHeader();
            this.columnHeader4 = new ColumnHeader();
            this.columnHeader5 = new ColumnHeader();
            this.slResizer1 = new SLResizer(this.components);
            this.btnMoveNext = new Button();
            this.btnMovePrev = new Button();
            this.btnPageDown = new Button();
            this.btnPageUp = new Button();
            this.btnUp = new Button();
            this.btnDwn = new Button();
            ((ISupportInitialize) this.slResizer1).BeginInit();
            base.SuspendLayout();
            this.btnOK.BackColor = Color.LightSteelBlue;
            this.btnOK.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.btnOK.ForeColor = SystemColors.ControlText;
            this.btnOK.Location = new Point(0x1f8, 0x278);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(0xf9, 60);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = false;
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.BackColor = Color.LightSteelBlue;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.btnCancel.ForeColor = SystemColors.ControlText;
            this.btnCancel.Location = new Point(0xf3, 0x278);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(0xf9, 60);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Abbrechen";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.lstBediener.BackColor = Color.WhiteSmoke;
            ColumnHeader[] values = new ColumnHeader[] { this.columnHeader1, this.columnHeader2, this.columnHeader3, this.columnHeader4, this.columnHeader5 };
            this.lstBediener.Columns.AddRange(values);
            this.lstBediener.Font = new Font("Microsoft Sans Serif", 20.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.lstBediener.FullRowSelect = true;
            this.lstBediener.GridLines = true;
            this.lstBediener.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.lstBediener.Location = new Point(0, 0);
            this.lstBediener.MultiSelect = false;
            this.lstBediener.Name = "lstBediener";
            this.lstBediener.Size = new Size(0x2e7, 0x248);
            this.lstBediener.TabIndex = 0;
            this.lstBediener.UseCompatibleStateImageBehavior = false;
            this.lstBediener.View = View.Details;
            this.lstBediener.ItemSelectionChanged += new ListViewItemSelectionChangedEventHandler(this.lstBediener_ItemSelectionChanged);
            this.lstBediener.MouseDoubleClick += new MouseEventHandler(this.lstBediener_MouseDoubleClick);
            this.columnHeader1.Text = "Bediener";
            this.columnHeader1.Width = 0x73;
            this.columnHeader2.Text = "Name";
            this.columnHeader2.Width = 0xfc;
            this.columnHeader3.Text = "Bediener-2";
            this.columnHeader3.Width = 0x8e;
            this.columnHeader4.Text = "Lager";
            this.columnHeader4.Width = 0x73;
            this.columnHeader5.Text = "Abgerechnet";
            this.columnHeader5.Width = 0x9f;
            ctrl.Control = this.btnOK;
            ctrl2.Control = this.btnCancel;
            ctrl3.Control = this.lstBediener;
            ctrl3.ResizeFont = false;
            this.slResizer1.Controls.Add(host);
            this.slResizer1.Controls.Add(ctrl);
            this.slResizer1.Controls.Add(ctrl2);
            this.slResizer1.Controls.Add(ctrl3);
            this.slResizer1.MainContainer = this;
            this.slResizer1.MainContainerStartSize = new Size(0x32f, 0x2fe);
            this.btnMoveNext.BackColor = Color.LightSteelBlue;
            this.btnMoveNext.BackgroundImage = Resource1.down;
            this.btnMoveNext.BackgroundImageLayout = ImageLayout.Stretch;
            this.btnMoveNext.Location = new Point(0x2ed, 0x188);
            this.btnMoveNext.Name = "btnMoveNext";
            this.btnMoveNext.Size = new Size(0x41, 60);
            this.btnMoveNext.TabIndex = 0x2c;
            this.btnMoveNext.UseVisualStyleBackColor = false;
            this.btnMoveNext.Click += new EventHandler(this.btnMoveNext_Click);
            this.btnMovePrev.BackColor = Color.LightSteelBlue;
            this.btnMovePrev.BackgroundImage = Resource1.up;
            this.btnMovePrev.BackgroundImageLayout = ImageLayout.Stretch;
            this.btnMovePrev.Location = new Point(0x2ed, 0x80);
            this.btnMovePrev.Name = "btnMovePrev";
            this.btnMovePrev.Size = new Size(0x41, 0x3e);
            this.btnMovePrev.TabIndex = 0x2b;
            this.btnMovePrev.UseVisualStyleBackColor = false;
            this.btnMovePrev.Click += new EventHandler(this.btnMovePrev_Click);
            this.btnPageDown.BackColor = Color.LightSteelBlue;
            this.btnPageDown.BackgroundImage = Resource1.page_down;
            this.btnPageDown.BackgroundImageLayout = ImageLayout.Stretch;
            this.btnPageDown.Location = new Point(0x2ed, 0x1ca);
            this.btnPageDown.Name = "btnPageDown";
            this.btnPageDown.Size = new Size(0x41, 0x3b);
            this.btnPageDown.TabIndex = 0x2a;
            this.btnPageDown.UseVisualStyleBackColor = false;
            this.btnPageDown.Click += new EventHandler(this.btnPageDown_Click);
            this.btnPageUp.BackColor = Color.LightSteelBlue;
            this.btnPageUp.BackgroundImage = Resource1.page_up;
            this.btnPageUp.BackgroundImageLayout = ImageLayout.Stretch;
            this.btnPageUp.Location = new Point(0x2ed, 0x42);
            this.btnPageUp.Name = "btnPageUp";
            this.btnPageUp.Size = new Size(0x41, 0x38);
            this.btnPageUp.TabIndex = 0x29;
            this.btnPageUp.UseVisualStyleBackColor = false;
            this.btnPageUp.Click += new EventHandler(this.btnPageUp_Click);
            this.btnUp.BackColor = Color.LightSteelBlue;
            this.btnUp.BackgroundImage = (Image) manager.GetObject("btnUp.BackgroundImage");
            this.btnUp.BackgroundImageLayout = ImageLayout.Stretch;
            this.btnUp.Location = new Point(0x2ed, 0);
            this.btnUp.Name = "btnUp";
            this.btnUp.Size = new Size(0x41, 60);
            this.btnUp.TabIndex = 40;
            this.btnUp.UseVisualStyleBackColor = false;
            this.btnUp.Click += new EventHandler(this.btnUp_Click);
            this.btnDwn.BackColor = Color.LightSteelBlue;
            this.btnDwn.BackgroundImage = (Image) manager.GetObject("btnDwn.BackgroundImage");
            this.btnDwn.BackgroundImageLayout = ImageLayout.Stretch;
            this.btnDwn.Location = new Point(0x2ed, 0x20b);
            this.btnDwn.Name = "btnDwn";
            this.btnDwn.Size = new Size(0x41, 60);
            this.btnDwn.TabIndex = 0x27;
            this.btnDwn.UseVisualStyleBackColor = false;
            this.btnDwn.Click += new EventHandler(this.btnDwn_Click);
            base.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.LightGray;
            base.CancelButton = this.btnCancel;
            base.ClientSize = new Size(0x32f, 0x2fe);
            base.ControlBox = false;
            base.Controls.Add(this.btnMoveNext);
            base.Controls.Add(this.btnMovePrev);
            base.Controls.Add(this.btnPageDown);
            base.Controls.Add(this.btnPageUp);
            base.Controls.Add(this.btnUp);
            base.Controls.Add(this.btnDwn);
            base.Controls.Add(this.btnOK);
            base.Controls.Add(this.btnCancel);
            base.Controls.Add(this.lstBediener);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "DboxBedienerUebersichtH";
            base.ShowIcon = false;
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.Manual;
            base.FormClosing += new FormClosingEventHandler(this.DboxBedienerUebersicht_FormClosing);
            base.Shown += new EventHandler(this.DboxBedienerUebersicht_Shown);
            ((ISupportInitialize) this.slResizer1).EndInit();
            base.ResumeLayout(false);
        }

        private void lstBediener_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Tag must hold integer text or this throws. The event also fires for deselection, so
            // this keeps the number of whichever item changed last.
            this.bedSelection = int.Parse(e.Item.Tag.ToString());
        }

        private void lstBediener_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Writes the current selection without the zero check that OK applies.
            KassePelrivexFilePCOM.WriteKasseFile("OK", clsHelpFunc.GetBedienerFormatedInteger(this.bedSelection), clsVariablen.Workstation);
            // A double-click with bedSelection still 0 writes that value and closes the dialog.
            this.isClosingOK = true;
            base.Close();
        }

        /// <summary>
        /// Shows KasseDaten.Daten2 as a warning and writes a bare "OK" with no staff number when
        /// the box returns OK. It neither closes this dialog nor touches isClosingOK.
        /// </summary>
        public void SetMessageBox()
        {
            if (MessageBox.Show(this._MKD.KasseDaten.Daten2, "Achtung", MessageBoxButtons.OK, MessageBoxIcon.Hand) == DialogResult.OK)
            {
                KassePelrivexFilePCOM.WriteKasseFile("OK", clsVariablen.Workstation);
            }
        }
    }
}
