/*
 * Handles the room-editing and table/label drawing tools of the seating-plan form. Mouse handlers
 * on a table panel draw a rubber-band rectangle while the left button is held and, on release,
 * create a table or a text label at that spot. The room edit box is built on first use and filled
 * from RaumAktuell. While it is open, panelRight is locked except the finish button. OK validates
 * the fields and writes the name, colours and font size to the database in one transaction, moving
 * the room to a new position if one was entered. ButtonBorderColorAktiv marks the chosen menu
 * button, and panelRightEnable unlocks the side panel again.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using kahelp;
using kalog;
using kalock;
using XTextBox;

namespace Tischplan
{
    public partial class formTischplan : Form
    {
        /// <summary>
        /// Draws the rubber-band rectangle while a table is being created by dragging. It runs only
        /// in TischAnlegen mode with the left button held; locMouseDownAbs is the press point, and
        /// the pointer is clamped to the panel area of sizePanelLeft before the rectangle is
        /// computed.
        /// </summary>
        private void TischPanel_MouseMove(object sender, MouseEventArgs e)
        {
            // Without this guard, ordinary mouse movement in any other tool mode would move and
            // show the preview rectangle.
            if (TischMenuStatus != enumTischMenuStatus.TischAnlegen ||
                e.Button != MouseButtons.Left)
                return;

            // The current pointer position is kept in locMouseDownRel and clamped to 0..Width and
            // 0..Height, so the preview cannot grow past the panel edges when the pointer leaves
            // it.
            locMouseDownRel = e.Location;

            if (locMouseDownRel.X < 0)
                locMouseDownRel.X = 0;
            if (locMouseDownRel.X > sizePanelLeft.Width)
                locMouseDownRel.X = sizePanelLeft.Width;

            if (locMouseDownRel.Y < 0)
                locMouseDownRel.Y = 0;
            if (locMouseDownRel.Y > sizePanelLeft.Height)
                locMouseDownRel.Y = sizePanelLeft.Height;

            // The rectangle spans from the press point to the pointer in any direction: the
            // smaller coordinate becomes Left/Top and the absolute difference becomes
            // Width/Height. Example: press at (100,50), pointer at (40,80) gives Left 40, Top 50,
            // Width 60, Height 30.
            panelTischPanelMouseMove.Left = locMouseDownRel.X < locMouseDownAbs.X ? locMouseDownRel.X : locMouseDownAbs.X;
            panelTischPanelMouseMove.Top = locMouseDownRel.Y < locMouseDownAbs.Y ? locMouseDownRel.Y : locMouseDownAbs.Y;
            panelTischPanelMouseMove.Width = locMouseDownRel.X < locMouseDownAbs.X ? locMouseDownAbs.X - locMouseDownRel.X : locMouseDownRel.X - locMouseDownAbs.X;
            panelTischPanelMouseMove.Height = locMouseDownRel.Y < locMouseDownAbs.Y ? locMouseDownAbs.Y - locMouseDownRel.Y : locMouseDownRel.Y - locMouseDownAbs.Y;

            // The size label follows the rectangle and is brought to the front so the rectangle
            // does not cover it.
            lblTischZeichnenVerschieben.Visible = true;
            lblTischZeichnenVerschieben.BringToFront();
            // If a left-aligned label would reach past the panel's right edge, it is right-aligned
            // to the rectangle instead.
            if (panelTischPanelMouseMove.Left + lblTischZeichnenVerschieben.Width > sizePanelLeft.Width)
                lblTischZeichnenVerschieben.Left = panelTischPanelMouseMove.Right - lblTischZeichnenVerschieben.Width;
            else
                lblTischZeichnenVerschieben.Left = panelTischPanelMouseMove.Left;
            // The label normally sits just above the rectangle; when there is no room above (Top
            // smaller than the label height) it goes directly below it.
            if (panelTischPanelMouseMove.Top < lblTischZeichnenVerschieben.Height)
                lblTischZeichnenVerschieben.Top = panelTischPanelMouseMove.Top + panelTischPanelMouseMove.Height;
            else
                lblTischZeichnenVerschieben.Top = panelTischPanelMouseMove.Top - lblTischZeichnenVerschieben.Height;

            // Shows the current size as "width, height", e.g. "60, 30".
            lblTischZeichnenVerschieben.Text = panelTischPanelMouseMove.Width + ", " + panelTischPanelMouseMove.Height;
        }

        /// <summary>
        /// Finishes a table or label creation on button release. It works only in TischAnlegen or
        /// LabelAnlegen mode, first hides the drag preview, then asks help for a new ID and returns
        /// without creating anything when the ID is 0.
        /// </summary>
        private void TischPanel_MouseUp(object sender, MouseEventArgs e)
        {
            if (TischMenuStatus != enumTischMenuStatus.TischAnlegen &&
                TischMenuStatus != enumTischMenuStatus.LabelAnlegen)
                return;

            panelTischPanelMouseMove.Visible = false;
            lblTischZeichnenVerschieben.Visible = false;

            int iNr = 0;
            if (TischMenuStatus == enumTischMenuStatus.TischAnlegen)
            {
                iNr = help.TischplanNeueTischID();
                if (iNr == 0)
                    return;

                Point locTisch = new Point();
                Size sizeTisch = new Size();
                // A release within iTischMinWidthHeight of the press point in both axes (strictly
                // inside) counts as a click rather than a drag. The table is then placed at the
                // release point with the width and height typed into the two text boxes. If either
                // box does not parse as an integer, nothing is created, although a new table ID
                // has already been requested.
                if (e.Location.X > locMouseDownAbs.X - iTischMinWidthHeight && e.Location.X < locMouseDownAbs.X + iTischMinWidthHeight &&
                    e.Location.Y > locMouseDownAbs.Y - iTischMinWidthHeight && e.Location.Y < locMouseDownAbs.Y + iTischMinWidthHeight)
                {
                    locTisch = e.Location;
                    int iBreite, iHoehe;
                    if (!int.TryParse(xtbTischAnlegenBreite.Text, out iBreite) || !int.TryParse(xtbTischAnlegenHoehe.Text, out iHoehe))
                        return;
                    sizeTisch.Width = iBreite;
                    sizeTisch.Height = iHoehe;
                }
                else
                {
                    // For a real drag, the rectangle is built from press and release points the
                    // same way as in MouseMove. Each side is raised to at least
                    // iTischMinWidthHeight. Example with a minimum of 20: press (100,100), release
                    // (110,300) gives width 10 raised to 20 and height 200.
                    locTisch.X = e.Location.X < locMouseDownAbs.X ? e.Location.X : locMouseDownAbs.X;
                    locTisch.Y = e.Location.Y < locMouseDownAbs.Y ? e.Location.Y : locMouseDownAbs.Y;

                    sizeTisch.Width = e.Location.X < locMouseDownAbs.X ? locMouseDownAbs.X - e.Location.X : e.Location.X - locMouseDownAbs.X;
                    sizeTisch.Height = e.Location.Y < locMouseDownAbs.Y ? locMouseDownAbs.Y - e.Location.Y : e.Location.Y - locMouseDownAbs.Y;

                    if (sizeTisch.Width < iTischMinWidthHeight)
                        sizeTisch.Width = iTischMinWidthHeight;
                    if (sizeTisch.Height < iTischMinWidthHeight)
                        sizeTisch.Height = iTischMinWidthHeight;
                }

                // Creates the table with the computed position and size, the fixed literals shown
                // here (Color.Coral and Color.Black among them) and the state of the Zusatz
                // checkbox. The last entry of ListTische is then brought to the front.
                TischAnlegen(iNr, 0, locTisch, sizeTisch, Color.Coral, Color.Black, 12, false, 0, true, cbTischAnlegenZusatz.Checked);
                ListTische[ListTische.Count - 1].BringToFront();
            }
            else
            {
                iNr = help.TischplanNeueLabelID();
                if (iNr == 0)
                    return;

                // A blank label text creates no label. The text box is cleared of whitespace and
                // focused so the user can type one, although a label ID has already been requested
                // at this point.
                if (tbLabelAnlegenText.Text.Trim() == string.Empty)
                {
                    tbLabelAnlegenText.Text = String.Empty;
                    tbLabelAnlegenText.Focus();
                }
                else
                {
                    // The label is anchored at the release point; only tables use the dragged
                    // rectangle.
                    LabelAnlegen(iNr, tbLabelAnlegenText.Text, e.Location, Color.Black, cbLabelAnlegenFontBold.Checked);
                    ListLabels[ListLabels.Count - 1].BringToFront();
                }
            }
        }

        /// <summary>
        /// Switches the room menu into edit mode and highlights the clicked button among its
        /// siblings. sender must be a Button whose parent holds the other menu buttons.
        /// </summary>
        private void btnRaumBearbeiten_Click(object sender, EventArgs e)
        {
            // Each handler in this file stamps dtInput with the current time when it runs.
            dtInput = DateTime.Now;

            RaumMenuStatus = enumRaumMenuStatus.RaumBearbeiten;
            ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);
        }

        /// <summary>
        /// Shows the room edit box for RaumAktuell. The box and its child controls are created
        /// once, on the first call, and reused afterwards. Each call reloads the fields from the
        /// current room and locks the rest of the side panel until OK or Abbrechen is pressed.
        /// </summary>
        private void uGroupBoxRaumBearb_Show()
        {
            if (uGroupBoxRaumBearb == null)
            {
                Font fontRaumBearb = new Font("Microsoft Sans Serif", 10);

                uGroupBoxRaumBearb = new UltraGroupBox();
                uGroupBoxRaumBearb.Name = "uGroupBoxRaumBearb";
                uGroupBoxRaumBearb.ForeColor = Color.FromArgb(53, 79, 112);
                // The edit box copies the size of uGroupBoxRaum and is placed left of panelRight
                // at the height of xtbTischNr.
                uGroupBoxRaumBearb.Size = uGroupBoxRaum.Size;
                uGroupBoxRaumBearb.Location = new Point(this.Width - panelRight.Width - uGroupBoxRaumBearb.Width, xtbTischNr.Location.Y);
                uGroupBoxRaumBearb.ViewStyle = GroupBoxViewStyle.VisualStudio2005;

                lblRaumBearbName = new Label();
                lblRaumBearbName.Name = "lblRaumBearbName";
                lblRaumBearbName.Size = new Size(40, 21);
                lblRaumBearbName.Location = new Point(6, 15);
                lblRaumBearbName.Font = fontRaumBearb;
                lblRaumBearbName.Text = "Text";
                lblRaumBearbName.BackColor = Color.Transparent;
                uGroupBoxRaumBearb.Controls.Add(lblRaumBearbName);

                tbRaumBearbName = new TextBox();
                tbRaumBearbName.Name = "tbRaumBearbName";
                tbRaumBearbName.ForeColor = Color.FromArgb(53, 79, 112);
                tbRaumBearbName.Size = new Size(133, 60);
                tbRaumBearbName.Location = new Point(50, 12);
                tbRaumBearbName.Font = fontRaumBearb;
                // The room name is limited to 30 characters.
                tbRaumBearbName.MaxLength = 30;
                tbRaumBearbName.Multiline = true;
                // The name box uses the same Enter, Leave, MouseUp and KeyUp handlers as the
                // form's other text boxes.
                tbRaumBearbName.Enter += new EventHandler(textBox_Enter);
                tbRaumBearbName.Leave += new EventHandler(textBox_Leave);
                tbRaumBearbName.MouseUp += new MouseEventHandler(textBox_MouseUp);
                tbRaumBearbName.KeyUp += new KeyEventHandler(textBox_KeyUp);
                uGroupBoxRaumBearb.Controls.Add(tbRaumBearbName);

                lblRaumBearbFore = new Label();
                lblRaumBearbFore.Name = "lblRaumBearbFore";
                lblRaumBearbFore.Size = new Size(40, 21);
                lblRaumBearbFore.Location = new Point(6, 83);
                lblRaumBearbFore.Font = fontRaumBearb;
                lblRaumBearbFore.Text = "Fore";
                lblRaumBearbFore.BackColor = Color.Transparent;
                uGroupBoxRaumBearb.Controls.Add(lblRaumBearbFore);

                uColorPickerRaumFore = new UltraColorPicker();
                uColorPickerRaumFore.Name = "uColorPickerRaumFore";
                uColorPickerRaumFore.ForeColor = Color.FromArgb(53, 79, 112);
                uColorPickerRaumFore.Size = new Size(133, 22);
                uColorPickerRaumFore.Location = new Point(50, 80);
                uColorPickerRaumFore.Font = fontRaumBearb;
                uGroupBoxRaumBearb.Controls.Add(uColorPickerRaumFore);

                lblRaumBearbBack = new Label();
                lblRaumBearbBack.Name = "lblRaumBearbBack";
                lblRaumBearbBack.Size = new Size(40, 21);
                lblRaumBearbBack.Location = new Point(6, 113);
                lblRaumBearbBack.Font = fontRaumBearb;
                lblRaumBearbBack.Text = "Back";
                lblRaumBearbBack.BackColor = Color.Transparent;
                uGroupBoxRaumBearb.Controls.Add(lblRaumBearbBack);

                uColorPickerRaumBack = new UltraColorPicker();
                uColorPickerRaumBack.Name = "uColorPickerRaumBack";
                uColorPickerRaumBack.ForeColor = Color.FromArgb(53, 79, 112);
                uColorPickerRaumBack.Size = new Size(133, 22);
                uColorPickerRaumBack.Location = new Point(50, 110);
                uColorPickerRaumBack.Font = fontRaumBearb;
                uGroupBoxRaumBearb.Controls.Add(uColorPickerRaumBack);

                lblRaumBearbFontSize = new Label();
                lblRaumBearbFontSize.Name = "lblRaumBearbFontSize";
                lblRaumBearbFontSize.Size = new Size(65, 21);
                lblRaumBearbFontSize.Location = new Point(6, 143);
                lblRaumBearbFontSize.Font = fontRaumBearb;
                lblRaumBearbFontSize.Text = "Fontsize";
                lblRaumBearbFontSize.BackColor = Color.Transparent;
                uGroupBoxRaumBearb.Controls.Add(lblRaumBearbFontSize);

                // A drop-down list limits the font size to the whole numbers 8 to 20, so
                // SelectedItem always holds an int.
                comboRaumBearbFontSize = new ComboBox();
                comboRaumBearbFontSize.Name = "comboRaumBearbFontSize";
                comboRaumBearbFontSize.ForeColor = Color.FromArgb(53, 79, 112);
                comboRaumBearbFontSize.Size = new Size(50, 24);
                comboRaumBearbFontSize.Location = new Point(75, 140);
                comboRaumBearbFontSize.Font = fontRaumBearb;
                comboRaumBearbFontSize.DropDownStyle = ComboBoxStyle.DropDownList;
                comboRaumBearbFontSize.Items.Add(8);
                comboRaumBearbFontSize.Items.Add(9);
                comboRaumBearbFontSize.Items.Add(10);
                comboRaumBearbFontSize.Items.Add(11);
                comboRaumBearbFontSize.Items.Add(12);
                comboRaumBearbFontSize.Items.Add(13);
                comboRaumBearbFontSize.Items.Add(14);
                comboRaumBearbFontSize.Items.Add(15);
                comboRaumBearbFontSize.Items.Add(16);
                comboRaumBearbFontSize.Items.Add(17);
                comboRaumBearbFontSize.Items.Add(18);
                comboRaumBearbFontSize.Items.Add(19);
                comboRaumBearbFontSize.Items.Add(20);
                comboRaumBearbFontSize.SelectedIndex = 0;
                uGroupBoxRaumBearb.Controls.Add(comboRaumBearbFontSize);

                lblRaumBearbRaumPosition = new Label();
                lblRaumBearbRaumPosition.Name = "lblRaumBearbRaumPosition";
                lblRaumBearbRaumPosition.Size = new Size(100, 21);
                lblRaumBearbRaumPosition.Location = new Point(6, 173);
                lblRaumBearbRaumPosition.Font = fontRaumBearb;
                lblRaumBearbRaumPosition.Text = "RaumPosition";
                lblRaumBearbRaumPosition.BackColor = Color.Transparent;
                uGroupBoxRaumBearb.Controls.Add(lblRaumBearbRaumPosition);

                // The position box accepts numbers with at most 2 digits before the decimal point,
                // configured through the XTextBox properties.
                xtbRaumBearbRaumPosition = new XTextBox.XTextBox();
                xtbRaumBearbRaumPosition.Name = "xtbRaumBearbRaumPosition";
                xtbRaumBearbRaumPosition.Font = fontRaumBearb;
                xtbRaumBearbRaumPosition.Size = new Size(30, 22);
                xtbRaumBearbRaumPosition.Location = new Point(110, 170);
                xtbRaumBearbRaumPosition.InsertMode = XTextBox.XTextBox.enumInsertMode.ZahlEinfügen;
                xtbRaumBearbRaumPosition.DigitsPredecimal = 2;
                xtbRaumBearbRaumPosition.Enter += new EventHandler(textBox_Enter);
                xtbRaumBearbRaumPosition.Leave += new EventHandler(textBox_Leave);
                xtbRaumBearbRaumPosition.MouseUp += new MouseEventHandler(textBox_MouseUp);
                xtbRaumBearbRaumPosition.KeyUp += new KeyEventHandler(textBox_KeyUp);
                uGroupBoxRaumBearb.Controls.Add(xtbRaumBearbRaumPosition);

                btnRaumBearbOK = new Button();
                btnRaumBearbOK.Name = "btnRaumBearbOK";
                btnRaumBearbOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
                btnRaumBearbOK.BackColor = Color.SteelBlue;
                btnRaumBearbOK.ForeColor = Color.White;
                // Both buttons span the box width minus a 6-pixel margin on each side and are 48
                // high. They are anchored from the bottom: OK at Height-108 and Abbrechen at
                // Height-54, which leaves a 6-pixel gap between them.
                btnRaumBearbOK.Size = new Size(uGroupBoxRaumBearb.Width - 12, 48);
                btnRaumBearbOK.Location = new Point(6, uGroupBoxRaumBearb.Height - 108);
                btnRaumBearbOK.Text = "OK";
                btnRaumBearbOK.Font = fontRaumBearb;
                btnRaumBearbOK.Click += new EventHandler(btnRaumBearbOK_Click);
                uGroupBoxRaumBearb.Controls.Add(btnRaumBearbOK);

                btnRaumBearbAbbrechen = new Button();
                btnRaumBearbAbbrechen.Name = "btnRaumBearbAbbrechen";
                btnRaumBearbAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
                btnRaumBearbAbbrechen.BackColor = Color.SteelBlue;
                btnRaumBearbAbbrechen.ForeColor = Color.White;
                btnRaumBearbAbbrechen.Size = new Size(uGroupBoxRaumBearb.Width - 12, 48);
                btnRaumBearbAbbrechen.Location = new Point(6, uGroupBoxRaumBearb.Height - 54);
                btnRaumBearbAbbrechen.Text = "Abbrechen";
                btnRaumBearbAbbrechen.Font = fontRaumBearb;
                btnRaumBearbAbbrechen.Click += new EventHandler(btnRaumBearbAbbrechen_Click);
                uGroupBoxRaumBearb.Controls.Add(btnRaumBearbAbbrechen);

                this.Controls.Add(uGroupBoxRaumBearb);
            }

            // The colour pickers get the room button's original colours (the *Orig properties),
            // not whatever colours the button currently shows.
            tbRaumBearbName.Text = RaumAktuell.RaumButton.Text;
            uColorPickerRaumFore.Value = RaumAktuell.RaumButtonForecolorOrig;
            uColorPickerRaumBack.Value = RaumAktuell.RaumButtonBackcolorOrig;
            // The button's font size is truncated to an int before the comparison, so a size of
            // 10.5 would select 10.
            foreach (int iFontSize in comboRaumBearbFontSize.Items)
            {
                if (Convert.ToInt32(iFontSize) == (int)RaumAktuell.RaumButton.Font.Size)
                {
                    comboRaumBearbFontSize.SelectedItem = iFontSize;
                    break;
                }
            }
            // If nothing is selected, the first entry (8) is used.
            if (comboRaumBearbFontSize.SelectedItem == null)
                comboRaumBearbFontSize.SelectedIndex = 0;

            // The shown position is 1-based: the first room in ListRaeume is position 1. It is
            // kept in iRaumPosition so OK can tell whether it changed.
            iRaumPosition = ListRaeume.IndexOf(RaumAktuell) + 1;
            xtbRaumBearbRaumPosition.Text = iRaumPosition.ToString();

            // Locks the current room's table panel and everything in panelRight. Inside
            // uGroupBoxRaum, only btnRaumBeenden stays usable, so the user can still end room
            // editing while the edit box is open.
            RaumAktuell.TischPanel.Enabled = false;
            foreach (Control panel in panelRight.Controls)
            {
                if (panel == uGroupBoxRaum)
                {
                    foreach (Control control in ((UltraGroupBox)panel).Controls)
                    {
                        if (control != btnRaumBeenden)
                            control.Enabled = false;
                    }
                }
                else
                {
                    panel.Enabled = false;
                }
            }

            uGroupBoxRaumBearb.Visible = true;
            uGroupBoxRaumBearb.BringToFront();
            // DoEvents lets the newly shown box paint before focus moves into the name field.
            Application.DoEvents();
            tbRaumBearbName.Focus();
        }

        /// <summary>
        /// Validates the edit box and saves it. Checks run in a fixed order, and the first failing
        /// field gets the focus with nothing saved: empty name, missing fore colour, missing back
        /// colour, no font size, then a position that does not parse, is 0 or is greater than the
        /// number of rooms.
        /// </summary>
        private void btnRaumBearbOK_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            int iPos;

            if (tbRaumBearbName.Text.Trim() == string.Empty)
            {
                tbRaumBearbName.Text = string.Empty;
                tbRaumBearbName.Focus();
            }
            else if (uColorPickerRaumFore.Value == null)
            {
                uColorPickerRaumFore.Focus();
            }
            else if (uColorPickerRaumBack.Value == null)
            {
                uColorPickerRaumBack.Focus();
            }
            else if (comboRaumBearbFontSize.SelectedItem == null)
            {
                comboRaumBearbFontSize.Focus();
            }
            else if (!int.TryParse(xtbRaumBearbRaumPosition.Text, out iPos) || iPos == 0 || iPos > ListRaeume.Count)
            {
                xtbRaumBearbRaumPosition.Focus();
                xtbRaumBearbRaumPosition.SelectAll();
            }
            else
            {
                // Every database change below runs in one transaction, so a failure in any
                // statement can roll back the whole edit.
                PsqlTransaction pst = null;
                try
                {
                    cmd.Parameters.Clear();
                    pst = cmd.Connection.BeginTransaction();

                    // Only the name is passed as a parameter. The colours are stored as ARGB
                    // integers from Color.ToArgb, and the font size as the selected number.
                    sSQL = "UPDATE katpsqlraum SET raumbezeichnung = ?" +
                                          ", raumfarbe = " + ((Color)uColorPickerRaumBack.Value).ToArgb().ToString() +
                                          ", schriftfarbe = " + ((Color)uColorPickerRaumFore.Value).ToArgb().ToString() +
                                          ", schriftgroesse = " + comboRaumBearbFontSize.SelectedItem.ToString() +
                                       " WHERE raumnummer = " + RaumAktuell.RaumNr;
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Add(new PsqlParameter("raumbezeichnung", tbRaumBearbName.Text));
                    cmd.ExecuteNonQuery();
                    cmd.Parameters.Clear();

                    // Changing the position renumbers rooms in katpsqlraum and the room reference
                    // in katpsqltipl, katpsqllabel and katpsqlbitm. The steps are: park the moved
                    // room under number 99, shift every room between old and new position by one,
                    // then give the parked room its new number. Parking it first keeps it out of
                    // the range that the shift touches.
                    if (int.Parse(xtbRaumBearbRaumPosition.Text) != iRaumPosition)
                    {
                        int iRaumPositionNeu = int.Parse(xtbRaumBearbRaumPosition.Text);

                        sSQL = "UPDATE katpsqlraum SET raumnummer = 99 WHERE raumnummer = " + iRaumPosition;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqltipl SET raum = 99 WHERE raum = " + iRaumPosition;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqllabel SET raum = 99 WHERE raum = " + iRaumPosition;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqlbitm SET raum = 99 WHERE raum = " + iRaumPosition;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();


                        // Moving to a lower position shifts the range up by one, moving higher
                        // shifts it down. Example, old 2 to new 4: room 2 goes to 99, rooms 2..4
                        // get -1 (3 becomes 2, 4 becomes 3), and 99 becomes 4. Example, old 4 to
                        // new 2: room 4 goes to 99, rooms 2..4 get +1 (2 becomes 3, 3 becomes 4),
                        // and 99 becomes 2.
                        sSQL = "UPDATE katpsqlraum SET raumnummer = raumnummer " +
                                                      (iRaumPositionNeu < iRaumPosition ? "+ 1 " : "- 1 ") +
                                                   "WHERE raumnummer >= " + (iRaumPositionNeu < iRaumPosition ? iRaumPositionNeu : iRaumPosition) +
                                                      " AND raumnummer <= " + (iRaumPositionNeu < iRaumPosition ? iRaumPosition : iRaumPositionNeu);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqltipl SET raum = raum " +
                                                      (iRaumPositionNeu < iRaumPosition ? "+ 1 " : "- 1 ") +
                                                   "WHERE raum >= " + (iRaumPositionNeu < iRaumPosition ? iRaumPositionNeu : iRaumPosition) + 
                                                      " AND raum <= " + (iRaumPositionNeu < iRaumPosition ? iRaumPosition : iRaumPositionNeu);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqllabel SET raum = raum " +
                                                      (iRaumPositionNeu < iRaumPosition ? "+ 1 " : "- 1 ") +
                                                   "WHERE raum >= " + (iRaumPositionNeu < iRaumPosition ? iRaumPositionNeu : iRaumPosition) +
                                                      " AND raum <= " + (iRaumPositionNeu < iRaumPosition ? iRaumPosition : iRaumPositionNeu);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqlbitm SET raum = raum " +
                                                      (iRaumPositionNeu < iRaumPosition ? "+ 1 " : "- 1 ") +
                                                   "WHERE raum >= " + (iRaumPositionNeu < iRaumPosition ? iRaumPositionNeu : iRaumPosition) +
                                                      " AND raum <= " + (iRaumPositionNeu < iRaumPosition ? iRaumPosition : iRaumPositionNeu);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // The last four statements move the parked room from 99 to its new number
                        // in all four tables.
                        sSQL = "UPDATE katpsqlraum SET raumnummer = " + iRaumPositionNeu + " WHERE raumnummer = 99";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqltipl SET raum = " + iRaumPositionNeu + " WHERE raum = 99";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqllabel SET raum = " + iRaumPositionNeu + " WHERE raum = 99";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "UPDATE katpsqlbitm SET raum = " + iRaumPositionNeu + " WHERE raum = 99";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                    }

                    pst.Commit();
                    // Clearing pst after Commit stops the catch blocks from rolling back a
                    // transaction that is already committed, if a later UI step throws.
                    pst = null;

                    // After a position change, the room and occupied-table lists are reloaded and
                    // the first room is selected. If ListRaeume is empty, the first entry of
                    // ListBelTischeRaeume is used instead.
                    if (int.Parse(xtbRaumBearbRaumPosition.Text) != iRaumPosition)
                    {
                        RefreshRaeume();
                        RefreshBelegteTische();
                        btnRaum_Click(ListRaeume.Count > 0 ? ListRaeume[0].RaumButton : ListBelTischeRaeume[0].RaumButton, new EventArgs());
                    }
                    else
                    {
                        // Without a position change, the current room button is updated in place
                        // and nothing is reloaded.
                        RaumAktuell.RaumButton.Text = tbRaumBearbName.Text;
                        // A new Font is built only when the size differs. It keeps the font family
                        // but always uses FontStyle.Regular.
                        if (RaumAktuell.RaumButton.Font.Size != float.Parse(comboRaumBearbFontSize.SelectedItem.ToString()))
                        {
                            RaumAktuell.RaumButton.Font = new Font(RaumAktuell.RaumButton.Font.FontFamily,
                                                                   float.Parse(comboRaumBearbFontSize.SelectedItem.ToString()),
                                                                   FontStyle.Regular);
                        }
                        RaumAktuell.RaumButtonForecolorOrig = (Color)uColorPickerRaumFore.Value;
                        RaumAktuell.RaumButtonBackcolorOrig = (Color)uColorPickerRaumBack.Value;
                    }

                    // The edit box is closed only on success. After an error it stays open with
                    // its values, so the user can retry.
                    uGroupBoxRaumBearb.Visible = false;
                    panelRightEnable();
                }
                catch (PsqlException ex)
                {
                    // Rollback runs only when the transaction was begun and not yet committed.
                    if (pst != null)
                        pst.Rollback();
                    help.log.Show_MessageBox(clsKalog.enumTabellen.tischplan, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    if (pst != null)
                        pst.Rollback();
                    help.log.Show_MessageBox(clsKalog.enumTabellen.tischplan, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                }
            }
        }

        /// <summary>
        /// Discards the edit box input without touching the database and unlocks panelRight. The
        /// current room's table panel, disabled in uGroupBoxRaum_Show, stays disabled until
        /// btnRaumBeenden_Click re-enables every room's panel.
        /// </summary>
        private void btnRaumBearbAbbrechen_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            uGroupBoxRaumBearb.Visible = false;
            panelRightEnable();
        }

        /// <summary>
        /// Switches the room menu into delete mode and highlights the clicked button, the same way
        /// btnRaumBearbeiten_Click does for edit mode.
        /// </summary>
        private void btnRaumLoeschen_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            RaumMenuStatus = enumRaumMenuStatus.RaumLoeschen;
            ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);
        }

        /// <summary>
        /// Leaves room editing. It resets the menu mode, cancels an open edit box, makes the bottom
        /// panel and every room's table panel usable again, and hides the room menu.
        /// </summary>
        private void btnRaumBeenden_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            RaumMenuStatus = enumRaumMenuStatus.Kein;
            // The null check is needed because the edit box exists only after
            // uGroupBoxRaumBearb_Show has run once.
            if (uGroupBoxRaumBearb != null && uGroupBoxRaumBearb.Visible)
                btnRaumBearbAbbrechen_Click(btnRaumBearbAbbrechen, new EventArgs());

            panelBottom.Enabled = true;
            uGroupBoxRaum.Visible = false;
            foreach (clsRaum raum in ListRaeume)
            {
                raum.TischPanel.Enabled = true;
            }

            OverlappingControlsHierarchy();

            // A new change GUID from help is stored in sIxvazaAendGUID after editing ends.
            sIxvazaAendGUID = help.Set_TischplanAenderungGUID();

            // Removes the tischplan lock through help.kalock, passing an empty string as the first
            // argument.
            help.kalock.Delete_lock(string.Empty, clsKalock.enumTabellen.tischplan);

            xtbTischNr.Focus();
            xtbTischNr.SelectAll();
        }

        /// <summary>
        /// Marks btn as the active menu button. With Aktiv true, every other Button in Container is
        /// reset first and btn is then turned orange. With Aktiv false, only btn is reset. Flat
        /// buttons change their border colour, other buttons their back colour; controls that are
        /// not Buttons are left alone.
        /// </summary>
        private void ButtonBorderColorAktiv(bool Aktiv, Control Container, Button btn)
        {
            if (Aktiv)
            {
                foreach (Control c in Container.Controls)
                {
                    if (c is Button && c != btn)
                    {
                        if (((Button)c).FlatStyle == System.Windows.Forms.FlatStyle.Flat)
                            ((Button)c).FlatAppearance.BorderColor = Color.FromArgb(0, 0, 0);
                        else
                            ((Button)c).BackColor = Color.LightSteelBlue;
                    }
                }
                if (btn.FlatStyle == System.Windows.Forms.FlatStyle.Flat)
                    btn.FlatAppearance.BorderColor = Color.Orange;
                else
                    btn.BackColor = Color.Orange;
            }
            else
            {
                if (btn.FlatStyle == System.Windows.Forms.FlatStyle.Flat)
                    btn.FlatAppearance.BorderColor = Color.FromArgb(0, 0, 0);
                else
                    btn.BackColor = Color.LightSteelBlue;
            }
        }

        /// <summary>
        /// Enables every direct child of panelRight and, for UltraGroupBox children, each of their
        /// direct children. This undoes the locking in uGroupBoxRaumBearb_Show, but it also enables
        /// controls there that were disabled for any other reason.
        /// </summary>
        private void panelRightEnable()
        {
            foreach (Control uPanel in panelRight.Controls)
            {
                if (uPanel is UltraGroupBox)
                {
                    foreach (Control uPanelControl in uPanel.Controls)
                    {
                        uPanelControl.Enabled = true;
                    }
                }
                uPanel.Enabled = true;
            }
        }
    }
}
