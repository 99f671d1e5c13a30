/*
 * Builds and drives a side panel for placing picture graphics on the current room of the table
 * plan, and starts the mouse handling used to drag controls. uGroupBoxGrafik_Show creates the
 * group box and its buttons on the first call only. On every call it disables the bottom panel's
 * controls except panelAndocken and switches straight into edit mode. The button handlers set the
 * shared GrafikMenuStatus, and Control_MouseDown reads it to decide whether a clicked control
 * becomes ctrlAktuell. GrafikAnlegen loads an image either through a file dialog, inserting a row
 * into katpsqlbitm, or from a stored file name, and adds a clsGrafik to ListGrafik. Closing the
 * panel restores the enabled states, fetches a new change GUID and releases the lock on
 * katpsqlbitm.
 */
#region NameSpaces
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Drawing;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kahelp;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using kalog;
using kalock;
using Infragistics.Win.UltraWinTabControl;
#endregion NameSpaces

namespace Tischplan
{
    public partial class formTischplan : Form
    {
        #region uGroupBoxGrafik

        /// <summary>
        /// ListBelTischeRaeume must hold at least one room, because the box's top and height come
        /// from its first RaumButton. The controls are built only while uGroupBoxGrafik is null and
        /// are reused afterwards. The steps after the if block run on every call.
        /// </summary>
        private void uGroupBoxGrafik_Show()
        {
            if (uGroupBoxGrafik == null)
            {
                Font f = new Font("Microsoft Sans Serif", 10);

                uGroupBoxGrafik = new UltraGroupBox();
                uGroupBoxGrafik.Name = "uGroupBoxGrafik";
                // The height spans from the first room button's top to the bottom of btnOK. For
                // example, RaumButton.Top 40 with btnOK.Top 480 and btnOK.Height 60 gives a height
                // of 500.
                uGroupBoxGrafik.Size = new Size(panelRight.Width, btnOK.Top + btnOK.Height - ListBelTischeRaeume[0].RaumButton.Top);
                uGroupBoxGrafik.Location = new Point(0, ListBelTischeRaeume[0].RaumButton.Top);
                uGroupBoxGrafik.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;

                lblGrafikFileName = new Label();
                lblGrafikFileName.Name = "lblGrafikFileName";
                lblGrafikFileName.Size = new Size(panelRight.Width - 12, 21);
                lblGrafikFileName.Location = new Point(6, 6);
                lblGrafikFileName.Font = new Font(f.OriginalFontName, 10, FontStyle.Bold);
                lblGrafikFileName.Text = string.Empty;
                lblGrafikFileName.BackColor = Color.Transparent;
                uGroupBoxGrafik.Controls.Add(lblGrafikFileName);

                btnGrafikAnlegen = new Button();
                btnGrafikAnlegen.Name = "btnGrafikAnlegen";
                btnGrafikAnlegen.FlatStyle = FlatStyle.Flat;
                btnGrafikAnlegen.BackColor = Color.SteelBlue;
                btnGrafikAnlegen.ForeColor = Color.White;
                btnGrafikAnlegen.Size = new Size(panelRight.Width - 12, 48);
                btnGrafikAnlegen.Location = new Point(6, 36);
                btnGrafikAnlegen.Text = "Grafik anlegen";
                btnGrafikAnlegen.Font = f;
                btnGrafikAnlegen.Click += new EventHandler(btnGrafikAnlegen_Click);
                uGroupBoxGrafik.Controls.Add(btnGrafikAnlegen);

                btnGrafikBearbeiten = new Button();
                btnGrafikBearbeiten.FlatAppearance.BorderSize = 1;
                btnGrafikBearbeiten.Name = "btnGrafikBearbeiten";
                btnGrafikBearbeiten.FlatStyle = FlatStyle.Flat;
                btnGrafikBearbeiten.BackColor = Color.SteelBlue;
                btnGrafikBearbeiten.ForeColor = Color.White;
                btnGrafikBearbeiten.Size = new Size(panelRight.Width - 12, 48);
                btnGrafikBearbeiten.Location = new Point(6, 90);
                btnGrafikBearbeiten.Text = "Grafik bearbeiten";
                btnGrafikBearbeiten.Font = f;
                btnGrafikBearbeiten.Click += new EventHandler(btnGrafikBearbeiten_Click);
                uGroupBoxGrafik.Controls.Add(btnGrafikBearbeiten);

                lblGrafikSizeMode = new Label();
                lblGrafikSizeMode.Name = "lblGrafikSizeMode";
                lblGrafikSizeMode.Size = new Size(70, 21);
                lblGrafikSizeMode.Location = new Point(6, 149);
                lblGrafikSizeMode.Font = f;
                lblGrafikSizeMode.Text = "SizeMode";
                lblGrafikSizeMode.BackColor = Color.Transparent;
                uGroupBoxGrafik.Controls.Add(lblGrafikSizeMode);

                comboGrafikSizeMode = new ComboBox();
                comboGrafikSizeMode.Name = "comboGrafikSizeMode";
                comboGrafikSizeMode.ForeColor = Color.FromArgb(53, 79, 112);
                comboGrafikSizeMode.Size = new Size(80, 24);
                comboGrafikSizeMode.Location = new Point(77, 146);
                comboGrafikSizeMode.Font = f;
                comboGrafikSizeMode.DropDownStyle = ComboBoxStyle.DropDownList;
                // The item order matters. Indexes 0, 1 and 2 map to PictureBoxSizeMode Normal,
                // AutoSize and StretchImage in comboGrafikSizeMode_SelectedIndexChanged, and the
                // index itself is saved as the sizemode column.
                comboGrafikSizeMode.Items.Add("Manuell");
                comboGrafikSizeMode.Items.Add("Original");
                comboGrafikSizeMode.Items.Add("Strecken");
                // The index is set before the SelectedIndexChanged handler is attached, so this
                // first selection writes nothing to the database.
                comboGrafikSizeMode.SelectedIndex = 0;
                comboGrafikSizeMode.SelectedIndexChanged += new EventHandler(comboGrafikSizeMode_SelectedIndexChanged);
                uGroupBoxGrafik.Controls.Add(comboGrafikSizeMode);

                btnGrafikSizeModeInfo = new Button();
                btnGrafikSizeModeInfo.Name = "btnGrafikSizeModeInfo";
                btnGrafikSizeModeInfo.ForeColor = Color.FromArgb(53, 79, 112);
                btnGrafikSizeModeInfo.Size = new Size(24, 24);
                btnGrafikSizeModeInfo.Location = new Point(159, 146);
                btnGrafikSizeModeInfo.BackgroundImage = Tischplan.Properties.Resources.ico_info;
                btnGrafikSizeModeInfo.BackgroundImageLayout = ImageLayout.Stretch;
                btnGrafikSizeModeInfo.Click += new EventHandler(btnGrafikSizeModeInfo_Click);
                uGroupBoxGrafik.Controls.Add(btnGrafikSizeModeInfo);

                lblGrafikInfo = new Label();
                lblGrafikInfo.Name = "lblGrafikInfo";
                lblGrafikInfo.Size = new Size(panelRight.Width - 12, 60);
                lblGrafikInfo.Location = new Point(6, 178);
                lblGrafikInfo.Font = new Font(f.OriginalFontName, 8);
                // The hint is visible only in edit mode: btnGrafikBearbeiten_Click shows it, and
                // the create, delete and close handlers hide it again.
                lblGrafikInfo.Text = "Maus über Grafik bewegen, um zu aktivieren." + "\n" +
                                     "Mit gedrückter linker Maustaste " + "\n" +
                                     "verschieben/ Größe ändern.";
                lblGrafikInfo.BackColor = Color.Transparent;
                lblGrafikInfo.ForeColor = Color.Red;
                lblGrafikInfo.Visible = false;
                uGroupBoxGrafik.Controls.Add(lblGrafikInfo);

                btnGrafikLoeschen = new Button();
                btnGrafikLoeschen.FlatAppearance.BorderSize = 1;
                btnGrafikLoeschen.Name = "btnGrafikLoeschen";
                btnGrafikLoeschen.FlatStyle = FlatStyle.Flat;
                btnGrafikLoeschen.BackColor = Color.SteelBlue;
                btnGrafikLoeschen.ForeColor = Color.White;
                btnGrafikLoeschen.Size = new Size(panelRight.Width - 12, 48);
                btnGrafikLoeschen.Location = new Point(6, 250);
                btnGrafikLoeschen.Text = "Grafik löschen";
                btnGrafikLoeschen.Font = f;
                btnGrafikLoeschen.Click += new EventHandler(btnGrafikLoeschen_Click);
                uGroupBoxGrafik.Controls.Add(btnGrafikLoeschen);

                btnGrafikMenuBeenden = new Button();
                btnGrafikMenuBeenden.Name = "btnGrafikMenuBeenden";
                btnGrafikMenuBeenden.FlatStyle = FlatStyle.Flat;
                btnGrafikMenuBeenden.BackColor = Color.SteelBlue;
                btnGrafikMenuBeenden.ForeColor = Color.White;
                btnGrafikMenuBeenden.Size = new Size(panelRight.Width - 12, 48);
                // The button is placed from the box height: a 48-pixel button plus 6 pixels of
                // margin puts it at Height - 54.
                btnGrafikMenuBeenden.Location = new Point(6, uGroupBoxGrafik.Height - 54);
                btnGrafikMenuBeenden.Text = "Beenden";
                btnGrafikMenuBeenden.Font = f;
                btnGrafikMenuBeenden.Click += new EventHandler(btnGrafikMenuBeenden_Click);
                uGroupBoxGrafik.Controls.Add(btnGrafikMenuBeenden);

                panelRight.Controls.Add(uGroupBoxGrafik);
            }

            // Every button's border is reset to black each time the box is shown, so no highlight
            // carries over before edit mode marks its own button.
            foreach (Control ctrl in uGroupBoxGrafik.Controls)
                if (ctrl is Button) ((Button)ctrl).FlatAppearance.BorderColor = Color.FromArgb(0, 0, 0);

            // panelAndocken stays usable, and everything else in the bottom panel is locked until
            // btnGrafikMenuBeenden_Click re-enables all of it.
            foreach (Control ctrl in panelBottom.Controls)
                if (ctrl != panelAndocken) ctrl.Enabled = false;

            uGroupBoxGrafik.Visible = true;
            // With no current control, the size-mode combo and the drag handlers start without a
            // selected graphic.
            ctrlAktuell = null;
            uGroupBoxGrafik.BringToFront();

            // The panel opens directly in edit mode. The handler acts only if GrafikMenuStatus is
            // not already GrafikBearbeiten.
            btnGrafikBearbeiten_Click(btnGrafikBearbeiten, new EventArgs());
        }

        private void comboGrafikSizeMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only a graphic that is the current control reacts here. With any other control, or
            // none, the selection changes just the combo.
            if (ctrlAktuell is clsGrafik)
                try
                {
                    // The database is written only when the chosen index differs from the
                    // graphic's present mode, so picking the mode it already has does nothing.
                    if (((ComboBox)sender).SelectedIndex == 0 && ((clsGrafik)ctrlAktuell).SizeMode != PictureBoxSizeMode.Normal ||
                        ((ComboBox)sender).SelectedIndex == 1 && ((clsGrafik)ctrlAktuell).SizeMode != PictureBoxSizeMode.AutoSize ||
                        ((ComboBox)sender).SelectedIndex == 2 && ((clsGrafik)ctrlAktuell).SizeMode != PictureBoxSizeMode.StretchImage)
                    {
                        if (((ComboBox)sender).SelectedIndex == 0) ((clsGrafik)ctrlAktuell).SizeMode = PictureBoxSizeMode.Normal;
                        if (((ComboBox)sender).SelectedIndex == 1) ((clsGrafik)ctrlAktuell).SizeMode = PictureBoxSizeMode.AutoSize;
                        if (((ComboBox)sender).SelectedIndex == 2) ((clsGrafik)ctrlAktuell).SizeMode = PictureBoxSizeMode.StretchImage;
                        // After the mode change the control is clamped to sizePanelLeft, so it
                        // cannot grow beyond the left panel, for example when AutoSize matches it
                        // to a large image.
                        if (ctrlAktuell.Width > sizePanelLeft.Width) ctrlAktuell.Width = sizePanelLeft.Width;
                        if (ctrlAktuell.Height > sizePanelLeft.Height) ctrlAktuell.Height = sizePanelLeft.Height;

                        // Width and height are saved divided by dblWidthFaktor and
                        // dblHeightFaktor, and the int cast truncates. With a factor of 1.5, a
                        // width of 301 px is saved as 200.
                        sSQL = "UPDATE katpsqlbitm " +
                               "SET sizemode = " + comboGrafikSizeMode.SelectedIndex +
                               ", buttonw = " + (int)(ctrlAktuell.Width / dblWidthFaktor) +
                               ", buttonh = " + (int)(ctrlAktuell.Height / dblHeightFaktor) +
                               " WHERE id = " + ((clsGrafik)ctrlAktuell).ID;

                        // The command object is shared, so parameters left over from an earlier
                        // statement are removed before this statement, which has none.
                        cmd.Parameters.Clear();
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                    }
                }
                catch (PsqlException ex)
                {
                    help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                }
        }

        private void btnGrafikSizeModeInfo_Click(object sender, EventArgs e)
        {
            MessageBox.Show("SizeMode:" + "\n" +
                            "Manuell: Die Grafik wird in ihrer Originalgröße dargestellt." + "\n" +
                            "Beim Verkleinern wird die Grafik abgeschnitten." + "\n" + "\n" +
                            "Original: Die Grafik wird in ihrer Originalgröße dargestellt." + "\n" +
                            "Keine Größenänderung möglich." + "\n" + "\n" +
                            "Strecken: Die Grafik wird in ihrer Breite und Höhe so gedehnt, dass sie den ihr zugewiesenen Raum ausfüllt.");
        }

        /// <summary>
        /// The drag grid is hidden first if moving is active, then help supplies a new graphic ID.
        /// An ID of 0 stops here before any dialog opens. On success the graphic is created through
        /// the file dialog and the menu goes back to edit mode.
        /// </summary>
        private void btnGrafikAnlegen_Click(object sender, EventArgs e)
        {
            if (bVerschieben) VerschiebenRasterShowHide(false);

            GrafikMenuStatus = enumGrafikMenuStatus.Kein;
            ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);

            int sid = help.TischplanNeueGrafikID();

            if (sid == 0) return;

            // Location (0, 0) matches the buttonx and buttony of 0 written by the insert. The
            // empty file name and size are replaced inside GrafikAnlegen with values taken from
            // the chosen file.
            GrafikAnlegen(true, sid, string.Empty, new System.Drawing.Point(0, 0), new System.Drawing.Size(), PictureBoxSizeMode.Normal);
            btnGrafikBearbeiten_Click(btnGrafikBearbeiten, new EventArgs());
            btnGrafikBearbeiten.Focus();
        }

        /// <summary>
        /// There are two paths. With Manuell set, the user picks a file and a row is inserted.
        /// Otherwise the graphic is rebuilt from the stored file name, location, size and mode.
        /// Both paths end by adding a clsGrafik on RaumAktuell.TischPanel with the shared mouse
        /// handlers. Any exception is shown through help.log, and no graphic is added.
        /// </summary>
        private void GrafikAnlegen(bool Manuell, int ID, string FileName,
                                   System.Drawing.Point location, System.Drawing.Size size, PictureBoxSizeMode sizeMode)
        {
            try
            {
                Image bitmap;
                string sPath;

                if (Manuell)
                {
                    // Editing of the previously selected graphic ends before the dialog opens.
                    if (ctrlAktuell is clsGrafik) ((clsGrafik)ctrlAktuell).Bearbeiten = false;
                    lblGrafikInfo.Visible = false;
                    OpenFileDialog odi = new OpenFileDialog();
                    odi.InitialDirectory = help.WorkingDirectory + "\\BITMAPS";
                    odi.FileName = string.Empty;
                    odi.Filter = "Grafik-Dateien (*.JPG, *.BMP, *.GIF, *.PNG)|*.JPG; *.BMP; *.GIF; *.PNG";
                    odi.ShowDialog();
                    // Cancelling the dialog leaves FileName empty, which resets the menu status
                    // and creates nothing.
                    if (odi.FileName == string.Empty)
                    {
                        GrafikMenuStatus = enumGrafikMenuStatus.Kein;
                        return;
                    }

                    // The file must lie directly in the BITMAPS subfolder of the working
                    // directory. The prefix check ignores case, and after removing the directory
                    // length plus 9 characters (the length of "\BITMAPS\") no backslash may
                    // remain. So ...\BITMAPS\a.png passes, while ...\BITMAPS\sub\a.png is
                    // rejected.
                    if (!odi.FileName.ToUpper().StartsWith(help.WorkingDirectory.ToUpper() + "\\BITMAPS\\") ||
                        odi.FileName.Remove(0, help.WorkingDirectory.Length + 9).Contains("\\"))
                    {
                        help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen,
                                                 "Datei muss sich im Kassen-Unterverzeichnis 'Bitmaps' befinden", MessageBoxButtons.OK);
                        return;
                    }
                    bitmap = Image.FromFile(odi.FileName);

                    // A newly chosen image needs at least 10x10 px. If it is smaller, the status
                    // is reset and nothing is saved.
                    if (bitmap.Width < 10 || bitmap.Height < 10)
                    {
                        help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen,
                                                 "Mindestmaß für Grafik: 10x10 px", MessageBoxButtons.OK);
                        GrafikMenuStatus = enumGrafikMenuStatus.Kein;
                        return;
                    }

                    sPath = odi.FileName;
                    // Only the bare file name is kept. The reload path rebuilds the full path from
                    // the BITMAPS folder and this name.
                    FileName = sPath.Substring(sPath.LastIndexOf("\\") + 1);
                    size = bitmap.Size;
                    // The size is clamped to the left panel before saving, so neither the stored
                    // size nor the first control size exceeds sizePanelLeft.
                    if (size.Width > sizePanelLeft.Width) size.Width = sizePanelLeft.Width;
                    if (size.Height > sizePanelLeft.Height) size.Height = sizePanelLeft.Height;
                    // The new row starts at 0,0 in the current room with an empty buttontag. The
                    // size is stored unscaled through the width and height factors, and sizemode
                    // is the combo index. The file name is the only value passed as a parameter.
                    sSQL = "INSERT INTO katpsqlbitm (id, bezeichnung, buttonx, buttony, buttonw, buttonh, buttontag, raum, sizemode) " +
                           "VALUES (" + ID + ", " +
                           "?, " + 0 + ", " + 0 + ", " +
                           (int)(size.Width / dblWidthFaktor) + ", " + (int)(size.Height / dblHeightFaktor) + ", " +
                           "'', " + RaumAktuell.RaumNr + ", " + comboGrafikSizeMode.SelectedIndex + ")";
                    cmd.Parameters.Clear();
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Add(new PsqlParameter("bezeichnung", odi.FileName.Substring(odi.FileName.LastIndexOf("\\") + 1)));
                    cmd.ExecuteNonQuery();
                }
                else
                {
                    sPath = help.WorkingDirectory + "\\BITMAPS\\" + FileName;
                    // If the file is missing, the user may delete the stored reference through the
                    // TISCHBILDER record with this ID. Either way, no graphic is created.
                    if (!System.IO.File.Exists(sPath))
                    {
                        if (help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen, "Datei existiert nicht: " + sPath + ". " + "\n" + "Verweis löschen?", MessageBoxButtons.YesNo) == DialogResult.Yes)
                            try
                            {
                                help.BtrvRec[clsKahelp.Table.TISCHBILDER]["id"] = ID;

                                // Delete runs only when the keyed read returns 0, meaning a record
                                // with that id was found.
                                if (help.BtrvRec[clsKahelp.Table.TISCHBILDER].Read(BtLib.Operation.Equals) == 0)
                                    help.BtrvRec[clsKahelp.Table.TISCHBILDER].Delete();
                            }
                            catch (BtLib.Exception ex)
                            {
                                help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.Tischplanänderungen, ex);
                            }
                            catch (Exception ex)
                            {
                                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Tischplanänderungen, ex);
                            }
                        return;
                    }
                    bitmap = Image.FromFile(sPath);

                    // A stored image smaller than 18x18 px is reported together with its file name
                    // and skipped.
                    if (bitmap.Width < 18 || bitmap.Height < 18)
                    {
                        help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen,
                                                 FileName + ": " + "Mindestmaß für Grafik: 18x18 px", MessageBoxButtons.OK);
                        return;
                    }
                }

                // Each graphic gets the same MouseDown, MouseMove and MouseUp handlers as the
                // other plan controls, so it takes part in the same move and resize logic.
                ListGrafik.Add(new clsGrafik(ID, RaumAktuell.TischPanel, bitmap, FileName));

                ListGrafik[ListGrafik.Count - 1].Location = location;
                ListGrafik[ListGrafik.Count - 1].Size = size;
                ListGrafik[ListGrafik.Count - 1].SizeMode = sizeMode;
                ListGrafik[ListGrafik.Count - 1].MouseDown += new MouseEventHandler(Control_MouseDown);
                ListGrafik[ListGrafik.Count - 1].MouseMove += new MouseEventHandler(Control_MouseMove);
                ListGrafik[ListGrafik.Count - 1].MouseUp += new MouseEventHandler(Control_MouseUp);
                // Only a newly created graphic is raised above the others. Reloaded graphics keep
                // the order in which they are added.
                if (Manuell)ListGrafik[ListGrafik.Count - 1].BringToFront();
            }
            catch (PsqlException ex)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplanänderungen, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Nothing happens if edit mode is already active. Otherwise the hint is shown, the drag
        /// grid is switched on, this button is marked, and every graphic is raised so it can be
        /// grabbed above the tables.
        /// </summary>
        private void btnGrafikBearbeiten_Click(object sender, EventArgs e)
        {
            if (GrafikMenuStatus != enumGrafikMenuStatus.GrafikBearbeiten)
            {
                lblGrafikInfo.Visible = true;

                GrafikMenuStatus = enumGrafikMenuStatus.GrafikBearbeiten;
                VerschiebenRasterShowHide(true);
                ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);

                foreach (clsGrafik grafik in ListGrafik)
                {
                    grafik.BringToFront();
                }
            }
        }

        /// <summary>
        /// No graphic is touched here. The drag grid is hidden if it is shown, the status becomes
        /// GrafikLoeschen and this button is marked.
        /// </summary>
        private void btnGrafikLoeschen_Click(object sender, EventArgs e)
        {
            if (bVerschieben) VerschiebenRasterShowHide(false);

            GrafikMenuStatus = enumGrafikMenuStatus.GrafikLoeschen;
            ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);

            lblGrafikInfo.Visible = false;
        }

        /// <summary>
        /// Undoes what uGroupBoxGrafik_Show set up. The grid is hidden if editing was active, the
        /// overlapping order is rearranged, the status returns to Kein, room buttons and all bottom
        /// panel controls are re-enabled, and the box is hidden.
        /// </summary>
        private void btnGrafikMenuBeenden_Click(object sender, EventArgs e)
        {
            if (GrafikMenuStatus == enumGrafikMenuStatus.GrafikBearbeiten)
                VerschiebenRasterShowHide(false);
            OverlappingControlsHierarchy();

            GrafikMenuStatus = enumGrafikMenuStatus.Kein;
            ListBelTischeRaeume[0].RaumButton.Enabled = true;
            // The guest and room lists may be empty, so their first button is enabled only when it
            // exists.
            if (ListZimmerRaeume.Count > 0) ListZimmerRaeume[0].RaumButton.Enabled = true;
            if (ListGaesteRaeume.Count > 0) ListGaesteRaeume[0].RaumButton.Enabled = true;

            foreach (Control ctrl in panelBottom.Controls) ctrl.Enabled = true;

            lblGrafikFileName.Text = string.Empty;
            uGroupBoxGrafik.Visible = false;

            foreach (clsRaum raum in ListRaeume) raum.TischPanel.Enabled = true;

            // Editing of a still selected graphic ends, since the panel and its hint are gone.
            if (ctrlAktuell is clsGrafik) ((clsGrafik)ctrlAktuell).Bearbeiten = false;
            lblGrafikInfo.Visible = false;

            // A new change GUID is stored before the lock on katpsqlbitm is released. Focus then
            // returns to the table number field with its text selected.
            sIxvazaAendGUID = help.Set_TischplanAenderungGUID();
            help.kalock.Delete_lock(string.Empty, clsKalock.enumTabellen.katpsqlbitm);

            xtbTischNr.Focus();
            xtbTischNr.SelectAll();
        }

        #endregion uGroupBoxGrafik

        #region Verschieben/ Resize

        /// <summary>
        /// The time is recorded first. The control is selected only while moving is on and the
        /// current menu allows its kind: table buttons and labels in the table menu, only graphics
        /// in the graphic menu, and nothing while a table label is being edited.
        /// </summary>
        private void Control_MouseDown(object sender, MouseEventArgs e)
        {
            dtInput = DateTime.Now;

            // Read without the outer negation, the block runs only if bVerschieben is true and
            // none of the three blocking cases applies.
            if (!(!bVerschieben || TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung ||
                  (TischMenuStatus != enumTischMenuStatus.Kein && !(sender is clsTischButton || sender is clsLabel)) ||
                  (GrafikMenuStatus != enumGrafikMenuStatus.Kein && !(sender is clsGrafik))))
            {
                ctrlAktuell = (Control)sender;
                // The absolute position, the click offset inside the control and the size are
                // saved as the starting point for the move or resize that follows.
                locMouseDownAbs = ((Control)sender).Location;
                locMouseDownRel = e.Location;

                sizeBeforeResize = ((Control)sender).Size;

                // The coordinate label is right-aligned to the control when it would overflow the
                // panel's right edge, and left-aligned otherwise.
                if (((Control)sender).Left + lblTischZeichnenVerschieben.Width > sizePanelLeft.Width) 
                    lblTischZeichnenVerschieben.Left = ((Control)sender).Right - lblTischZeichnenVerschieben.Width;
                else 
                    lblTischZeichnenVerschieben.Left = ((Control)sender).Left;

                // The label goes below the control when there is no room above. For example, a
                // control at Top 5 with a 20-pixel label gets the label at Top + Height; a control
                // at Top 100 gets it at 80.
                if (((Control)sender).Top < lblTischZeichnenVerschieben.Height) 
                    lblTischZeichnenVerschieben.Top = ((Control)sender).Top + ((Control)sender).Height;
                else 
                    lblTischZeichnenVerschieben.Top = ((Control)sender).Top - lblTischZeichnenVerschieben.Height;
                lblTischZeichnenVerschieben.Text = ((Control)sender).Left + ", " + ((Control)sender).Top;
                lblTischZeichnenVerschieben.Visible = true;
                lblTischZeichnenVerschieben.BringToFront();

                // The control is raised after the label so that it is drawn above all other
                // controls.
                ctrlAktuell.BringToFront();
            }
        }
        #endregion Verschieben/ Resize

    }
}
