/*
 * Opens a table-and-label editing menu inside the right-hand panel of the seating-plan form. The
 * click handler only continues in a plain room. It then disables the first button of each room
 * list, switches off an active table-join mode and requests a lock on the Zuordnung table. Only
 * once that lock is granted does it check the plan for changes and show the menu. The menu's group
 * box and its controls are built once, on the first show, and kept in fields. Every later show
 * reuses them, resets the inputs to their defaults, disables the bottom panel and brings the menu
 * to the front.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Printing;
using kalog;
using kalock;
using Pervasive.Data.SqlClient;
using kahelp;
using System.IO.Ports;
using Infragistics.Win.Misc;
using XTextBox;
using BtLib;

    
namespace Tischplan
{
    public partial class formTischplan : Form
    {
        /// <summary>
        /// The input timestamp is set before any check, so it is renewed even when the room check
        /// or the lock rejects the click and the menu never opens.
        /// </summary>
        private void btnTischMenu_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;  // Zeiterfassung starten

            // Tables and labels can only be edited in a plain room (RaumArt.Raum).
            if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum)
            {
                // Returning here leaves everything untouched: no room button has been disabled yet
                // and no lock has been requested.
                help.log.Show_MessageBox(clsKalog.enumTabellen.Zuordnung, "Bitte Raum auswählen", MessageBoxButtons.OK);
                return;
            }

            // Only the first button of each room list is disabled. ListBelTischeRaeume is indexed
            // without a Count check, so it must hold at least one room, while the other two lists
            // may be empty.
            ListBelTischeRaeume[0].RaumButton.Enabled = false;
            if (ListZimmerRaeume.Count > 0) ListZimmerRaeume[0].RaumButton.Enabled = false;
            if (ListGaesteRaeume.Count > 0) ListGaesteRaeume[0].RaumButton.Enabled = false;


            // platz zusammen zurück
            if (btnTischZusammen.BackColor == Color.Orange) btnTischZusammen_Click(btnTischZusammen, new EventArgs());

            // The room buttons are already disabled when the lock is requested. If the lock fails,
            // those same buttons are re-enabled and the method returns without showing the menu.
            // The join mode switched off above stays off.
            if (!help.kalock.Try_insert_lock(String.Empty, clsKalock.enumTabellen.Zuordnung, true))
            {
                ListBelTischeRaeume[0].RaumButton.Enabled = true;
                if (ListZimmerRaeume.Count > 0) ListZimmerRaeume[0].RaumButton.Enabled = true;
                if (ListGaesteRaeume.Count > 0) ListGaesteRaeume[0].RaumButton.Enabled = true;
                return;
            }

            // This runs only after the lock is held and before the menu appears.
            TischplanAenderungPruefen(false, true);

            uGroupBoxTisch_Show();
        }

        /// <summary>
        /// Builds the menu only while the field is still null, then reuses the same controls on
        /// every later call. The reset and disabling steps after the build block run each time.
        /// </summary>
        private void uGroupBoxTisch_Show()
        {
            if (uGroupBoxTisch == null)
            {
                // Fonts
                Font fnt = new Font("Microsoft Sans Serif", 8);
                // Two fonts are used: the 8 point font for the red info labels and the 10 point
                // font for buttons, inputs and their captions.
                Font fntButton = new Font("Microsoft Sans Serif", 10);

                // GroupBox
                uGroupBoxTisch = new Infragistics.Win.Misc.UltraGroupBox();
                uGroupBoxTisch.Name = "uGroupBoxTisch";
                // The box reaches from one room-button height plus 3 px above the first room
                // button down to the bottom edge of btnOK. For example, with RaumButton Top 100
                // and Height 40 and btnOK Top 600 and Height 50, the box gets Top 57 and Height
                // 593, which ends at 650. That is exactly btnOK.Top + btnOK.Height. Size and
                // position are computed only once, when the box is created.
                uGroupBoxTisch.Size = new Size(this.panelRight.Width, btnOK.Top + btnOK.Height - ListBelTischeRaeume[0].RaumButton.Top + ListBelTischeRaeume[0].RaumButton.Height + 3);
                uGroupBoxTisch.Location = new Point(0, ListBelTischeRaeume[0].RaumButton.Top - ListBelTischeRaeume[0].RaumButton.Height - 3);
                uGroupBoxTisch.ViewStyle = GroupBoxViewStyle.Office2007;


                // Buttons
                btnTischAnlegen = new Button();
                btnTischAnlegen.Name = "btnTischAnlegen";
                btnTischAnlegen.FlatStyle = FlatStyle.Flat;
                btnTischAnlegen.BackColor = Color.SteelBlue;
                btnTischAnlegen.ForeColor = Color.White;
                // A width of panelRight.Width - 12 at x 6 leaves a 6 px margin on both sides. The
                // other full-width buttons use the same rule.
                btnTischAnlegen.Size = new Size(this.panelRight.Width - 12, 48);
                btnTischAnlegen.Location = new Point(6, 6);
                btnTischAnlegen.Text = "Neuer Tisch";
                btnTischAnlegen.Font = fntButton;
                // The new-table and new-label buttons are wired to the same handler, which
                // receives the clicked button as sender.
                btnTischAnlegen.Click += new EventHandler(btnTischLabelAnlegen_Click);
                uGroupBoxTisch.Controls.Add(btnTischAnlegen);

                lblTischAnlegenWidth = new Label();
                lblTischAnlegenWidth.Name = "lblTischAnlegenWidth";
                lblTischAnlegenWidth.Size = new Size(45, 21);
                lblTischAnlegenWidth.Location = new Point(6, 65);
                lblTischAnlegenWidth.Font = fntButton;
                lblTischAnlegenWidth.Text = "Breite";
                lblTischAnlegenWidth.BackColor = Color.Transparent;
                uGroupBoxTisch.Controls.Add(lblTischAnlegenWidth);

                xtbTischAnlegenBreite = new XTextBox.XTextBox();
                xtbTischAnlegenBreite.Name = "xtbTischAnlegenWidth";
                xtbTischAnlegenBreite.ForeColor = Color.FromArgb(53, 79, 112);
                xtbTischAnlegenBreite.Size = new Size(30, 22);
                xtbTischAnlegenBreite.Location = new Point(55, 62);
                // Decimal mode with three digits before the point and none after limits the width
                // to a whole number of at most three digits. It starts at 80.
                xtbTischAnlegenBreite.InsertMode = XTextBox.XTextBox.enumInsertMode.Decimal;
                xtbTischAnlegenBreite.DigitsPredecimal = 3;
                xtbTischAnlegenBreite.DigitsDecimal = 0;
                xtbTischAnlegenBreite.Text = "80";
                xtbTischAnlegenBreite.Font = fntButton;
                // The same four shared text-box handlers are attached to the width, height and
                // label-text inputs.
                xtbTischAnlegenBreite.Enter += new EventHandler(textBox_Enter);
                xtbTischAnlegenBreite.Leave += new EventHandler(textBox_Leave);
                xtbTischAnlegenBreite.MouseUp += new MouseEventHandler(textBox_MouseUp);
                xtbTischAnlegenBreite.KeyUp += new KeyEventHandler(textBox_KeyUp);
                uGroupBoxTisch.Controls.Add(xtbTischAnlegenBreite);

                lblTischAnlegenHeight = new Label();
                lblTischAnlegenHeight.Name = "lblTischAnlegenHeight";
                lblTischAnlegenHeight.Size = new Size(45, 21);
                lblTischAnlegenHeight.Location = new Point(95, 65);
                lblTischAnlegenHeight.Font = fntButton;
                lblTischAnlegenHeight.Text = "Höhe";
                lblTischAnlegenHeight.BackColor = Color.Transparent;
                uGroupBoxTisch.Controls.Add(lblTischAnlegenHeight);

                xtbTischAnlegenHoehe = new XTextBox.XTextBox();
                xtbTischAnlegenHoehe.Name = "xtbTischAnlegenHeight";
                xtbTischAnlegenHoehe.ForeColor = Color.FromArgb(53, 79, 112);
                xtbTischAnlegenHoehe.Size = new Size(30, 22);
                xtbTischAnlegenHoehe.Location = new Point(144, 62);
                xtbTischAnlegenHoehe.InsertMode = XTextBox.XTextBox.enumInsertMode.Decimal;
                xtbTischAnlegenHoehe.DigitsPredecimal = 3;
                xtbTischAnlegenHoehe.DigitsDecimal = 0;
                // The height default of 60 is set here at creation and set again on every show.
                xtbTischAnlegenHoehe.Text = "60";
                xtbTischAnlegenHoehe.Font = fntButton;
                xtbTischAnlegenHoehe.Enter += new EventHandler(textBox_Enter);
                xtbTischAnlegenHoehe.Leave += new EventHandler(textBox_Leave);
                xtbTischAnlegenHoehe.MouseUp += new MouseEventHandler(textBox_MouseUp);
                xtbTischAnlegenHoehe.KeyUp += new KeyEventHandler(textBox_KeyUp);
                uGroupBoxTisch.Controls.Add(xtbTischAnlegenHoehe);

                cbTischAnlegenZusatz = new CheckBox();
                cbTischAnlegenZusatz.Name = "cbTischAnlegenZusatz";
                cbTischAnlegenZusatz.ForeColor = Color.FromArgb(53, 79, 112);
                cbTischAnlegenZusatz.Font = fntButton;
                cbTischAnlegenZusatz.Text = "Zusatzelement";
                cbTischAnlegenZusatz.AutoSize = true;
                // This checkbox sits below the two size fields. It belongs to the new-table
                // section above the new-label button at y 122.
                cbTischAnlegenZusatz.Location = new Point(6, 92);
                cbTischAnlegenZusatz.BackColor = Color.Transparent;
                uGroupBoxTisch.Controls.Add(cbTischAnlegenZusatz);


                btnLabelAnlegen = new Button();
                btnLabelAnlegen.Name = "btnLabelAnlegen";
                btnLabelAnlegen.FlatStyle = FlatStyle.Flat;
                btnLabelAnlegen.BackColor = Color.SteelBlue;
                btnLabelAnlegen.ForeColor = Color.White;
                btnLabelAnlegen.Size = new Size(this.panelRight.Width - 12, 48);
                btnLabelAnlegen.Location = new Point(6, 122);
                btnLabelAnlegen.Text = "Neues Label";
                btnLabelAnlegen.Font = fntButton;
                btnLabelAnlegen.Click += new EventHandler(btnTischLabelAnlegen_Click);
                uGroupBoxTisch.Controls.Add(btnLabelAnlegen);


                lblLabelAnlegenText = new Label();
                lblLabelAnlegenText.Name = "lblLabelAnlegenText";
                lblLabelAnlegenText.Size = new Size(42, 20);
                lblLabelAnlegenText.Location = new Point(6, 178);
                lblLabelAnlegenText.Font = fntButton;
                lblLabelAnlegenText.Text = "Text";
                lblLabelAnlegenText.BackColor = Color.Transparent;
                uGroupBoxTisch.Controls.Add(lblLabelAnlegenText);

                cbLabelAnlegenFontBold = new CheckBox();
                cbLabelAnlegenFontBold.Name = "cbLabelAnlegenFontBold";
                cbLabelAnlegenFontBold.ForeColor = Color.FromArgb(53, 79, 112);
                cbLabelAnlegenFontBold.Font = fntButton;
                cbLabelAnlegenFontBold.Text = "Fett";
                cbLabelAnlegenFontBold.AutoSize = true;
                cbLabelAnlegenFontBold.Location = new Point(6, 198);
                cbLabelAnlegenFontBold.BackColor = Color.Transparent;
                uGroupBoxTisch.Controls.Add(cbLabelAnlegenFontBold);
                
                tbLabelAnlegenText = new TextBox();
                tbLabelAnlegenText.Name = "tbLabelAnlegenText";
                tbLabelAnlegenText.ForeColor = Color.FromArgb(53, 79, 112);
                tbLabelAnlegenText.Size = new Size(this.panelRight.Width - 58, 40);
                tbLabelAnlegenText.Location = new Point(52, 178);
                tbLabelAnlegenText.Font = fntButton;
                // Label text is limited to 70 characters and may span several lines within the 40
                // px high box.
                tbLabelAnlegenText.MaxLength = 70;
                tbLabelAnlegenText.Multiline = true;
                tbLabelAnlegenText.Enter += new EventHandler(textBox_Enter);
                tbLabelAnlegenText.Leave += new EventHandler(textBox_Leave);
                tbLabelAnlegenText.MouseUp += new MouseEventHandler(textBox_MouseUp);
                tbLabelAnlegenText.KeyUp += new KeyEventHandler(textBox_KeyUp);
                uGroupBoxTisch.Controls.Add(tbLabelAnlegenText);
                // The text box spans y 178 to 218, which is the same band as the bold checkbox at
                // y 198. Bringing it to the front keeps it on top wherever the two meet.
                tbLabelAnlegenText.BringToFront();


                btnTischLabelBearbeiten = new Button();
                btnTischLabelBearbeiten.Name = "btnTischLabelBearbeiten";
                btnTischLabelBearbeiten.FlatStyle = FlatStyle.Flat;
                btnTischLabelBearbeiten.BackColor = Color.SteelBlue;
                btnTischLabelBearbeiten.ForeColor = Color.White;
                btnTischLabelBearbeiten.Size = new Size(this.panelRight.Width - 12, 48);
                btnTischLabelBearbeiten.Location = new Point(6, 224);
                btnTischLabelBearbeiten.Text = "Tisch/ Label bearbeiten";
                btnTischLabelBearbeiten.Font = fntButton;
                btnTischLabelBearbeiten.Click += new EventHandler(btnTischLabelBearbeiten_Click);
                uGroupBoxTisch.Controls.Add(btnTischLabelBearbeiten);

                lblTischBearbeitenInfo = new Label();
                lblTischBearbeitenInfo.Name = "lblTischBearbeitenInfo";
                lblTischBearbeitenInfo.AutoSize = true;
                lblTischBearbeitenInfo.Location = new Point(6, 276);
                lblTischBearbeitenInfo.Font = fnt;
                // The usage hint is created hidden. The reset block in this method also hides it
                // on every show.
                lblTischBearbeitenInfo.Text = "Tisch/ Label anklicken: bearbeiten\nGedrückte linke Maus: verschieben/\nGröße ändern (nur Tische mit \nWinkel 0, 90, 180, 270, 360)";
                lblTischBearbeitenInfo.BackColor = Color.Transparent;
                lblTischBearbeitenInfo.ForeColor = Color.Red;
                lblTischBearbeitenInfo.Visible = false;
                uGroupBoxTisch.Controls.Add(lblTischBearbeitenInfo);


                lblTischBearbeitenUebern = new Label();
                lblTischBearbeitenUebern.Name = "lblTischBearbeitenUebern";
                lblTischBearbeitenUebern.AutoSize = true;
                // This label starts empty and sits at y 284, inside the area of the multi-line
                // hint above. The reset block hides it on every show.
                lblTischBearbeitenUebern.Location = new Point(6, 284);
                lblTischBearbeitenUebern.Font = fnt;
                lblTischBearbeitenUebern.Text = String.Empty;
                lblTischBearbeitenUebern.BackColor = Color.Transparent;
                lblTischBearbeitenUebern.ForeColor = Color.Red;
                uGroupBoxTisch.Controls.Add(lblTischBearbeitenUebern);


                btnTischLabelLoeschen = new Button();
                btnTischLabelLoeschen.Name = "btnTischLabelLoeschen";
                btnTischLabelLoeschen.FlatStyle = FlatStyle.Flat;
                btnTischLabelLoeschen.BackColor = Color.SteelBlue;
                btnTischLabelLoeschen.ForeColor = Color.White;
                btnTischLabelLoeschen.Size = new Size(this.panelRight.Width - 12, 48);
                btnTischLabelLoeschen.Location = new Point(6, 338);
                btnTischLabelLoeschen.Text = "Tisch/ Label löschen";
                btnTischLabelLoeschen.Font = fntButton;
                btnTischLabelLoeschen.Click += new EventHandler(btnTischLabelLoeschen_Click);
                uGroupBoxTisch.Controls.Add(btnTischLabelLoeschen);

                btnTischMenuBeenden = new Button();
                btnTischMenuBeenden.Name = "btnTischMenuBeenden";
                btnTischMenuBeenden.FlatStyle = FlatStyle.Flat;
                btnTischMenuBeenden.BackColor = Color.SteelBlue;
                btnTischMenuBeenden.ForeColor = Color.White;
                btnTischMenuBeenden.Size = new Size(this.panelRight.Width - 12, 48);
                // The exit button is positioned from the box's computed height: 54 px above the
                // bottom plus a 48 px height leaves a 6 px bottom margin. With a height of 593 it
                // lands at y 539.
                btnTischMenuBeenden.Location = new Point(6, uGroupBoxTisch.Height - 54);
                btnTischMenuBeenden.Text = "Beenden";
                btnTischMenuBeenden.Font = fntButton;
                btnTischMenuBeenden.Click += new EventHandler(btnTischMenuBeenden_Click);
                uGroupBoxTisch.Controls.Add(btnTischMenuBeenden);

                // The box is added to panelRight only here, so it is attached exactly once.
                panelRight.Controls.Add(uGroupBoxTisch);

            }

            // init buttons
            foreach (Control c in uGroupBoxTisch.Controls)
            {
                // Every show resets the border color of each button in the menu to black,
                // overwriting any color left from a previous session.
                if (c is Button) ((Button)c).FlatAppearance.BorderColor = Color.FromArgb(0, 0, 0);
            }

            // init input elements
            xtbTischAnlegenBreite.Text = "80";
            // The defaults are reapplied on each show, so sizes, text and checkboxes from an
            // earlier session do not carry over. The width default of 80 is reset just before this
            // line.
            xtbTischAnlegenHoehe.Text = "60";
            tbLabelAnlegenText.Text = String.Empty;
            cbLabelAnlegenFontBold.Checked = false;
            cbTischAnlegenZusatz.Checked = false;
            lblTischBearbeitenInfo.Visible = false;
            lblTischBearbeitenUebern.Visible = false;


            // disable buttons
            foreach (Control c in panelBottom.Controls)
            {
                // Every control in the bottom panel except panelAndocken is disabled. Nothing in
                // this method enables them again.
                if (c != panelAndocken) c.Enabled = false;
            }


            // menu visible
            uGroupBoxTisch.Visible = true;
            // The box is made visible and brought to the front so it covers the other controls in
            // panelRight, including the room buttons it overlaps.
            uGroupBoxTisch.BringToFront();
        }
    }
}
