/*
 * Builds and shows an editing panel for the control held in ctrlAktuell, which is either a
 * clsTischButton or a label-like control. On the first call it creates every input once, stores
 * each in a form field, wires the shared textBox_* handlers and adds the group box to panelRight;
 * later calls reuse those same controls. Every call then shows or hides inputs by the control's
 * type, fills them from ctrlAktuell, disables the room's TischPanel and all other panelRight
 * children, shows the box and sets TischMenuStatus. The OK and Abbrechen click handlers and the
 * Zusatz and Alle/keine handlers are wired here and work on these shared fields.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Ordercard;
using Stimulsoft.Report;
using Stimulsoft.Report.Print;
using Stimulsoft.Report.Export;
using System.Resources;
using NFCReader;
using System.Xml.XPath;

namespace Tischplan
{
	public partial class formTischplan : System.Windows.Forms.Form
	{
		#region uGroupBoxTischBearb anzeigen ***********************************************************************************************************
		/// <summary>
		/// Needs ctrlAktuell and RaumAktuell to be set, because both are dereferenced without
		/// checks. uGroupBoxTisch must already have its final position, because the new box's size
		/// and location are derived from it. The method can be called again for another control,
		/// and each call refills the same inputs.
		/// </summary>
		private void uGroupBoxTischBearb_Show()
		{
			// The controls are built only once, so sizes taken from panelRight.Width and
			// uGroupBoxTisch at this moment stay fixed. Later resizing of those parents does not
			// re-lay out this box.
			if (uGroupBoxTischBearb == null)
			{
				// f (8 pt) is used for hint texts and the transfer checkboxes, and fk (10 pt) is
				// used for the main inputs and buttons.
				Font f = new Font("Microsoft Sans Serif", 8);
				Font fk = new Font("Microsoft Sans Serif", 10);

				uGroupBoxTischBearb = new UltraGroupBox();
				uGroupBoxTischBearb.Name = "uGroupBoxTischBearb";
				uGroupBoxTischBearb.ForeColor = Color.FromArgb(53, 79, 112);
				// The box is 20 % taller than uGroupBoxTisch. For example, a height of 500 gives
				// 600.
				uGroupBoxTischBearb.Size = new System.Drawing.Size(panelRight.Width, (int)(uGroupBoxTisch.Height * 1.2));
				// Y = Top − ownHeight + uGroupBoxTisch.Height, so both boxes share the same bottom
				// edge. With Top 100 and height 500 the new box starts at 0 and ends at 600, like
				// uGroupBoxTisch (100 + 500). If Top is smaller than 20 % of that height, Y
				// becomes negative and the top is clipped.
				uGroupBoxTischBearb.Location = new System.Drawing.Point(0, uGroupBoxTisch.Top - uGroupBoxTischBearb.Height + uGroupBoxTisch.Height);
				uGroupBoxTischBearb.ViewStyle = GroupBoxViewStyle.Office2003;

				// Shares location (6,9) with lblLabelBearbText. The visibility block below shows
				// only one of the two, depending on the control type.
				lblTischBearbNr = new Label();
				lblTischBearbNr.Name = "lblTischBearbNr";
				lblTischBearbNr.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbNr.Size = new System.Drawing.Size(40, 21);
				lblTischBearbNr.Location = new System.Drawing.Point(6, 9);
				lblTischBearbNr.Font = fk;
				lblTischBearbNr.Text = "Nr";
				lblTischBearbNr.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbNr);

				// Number input with up to 14 integer digits, no decimals and no group separator,
				// in overwrite mode. Besides the shared enter/leave/mouse/key-up handlers it gets
				// its own KeyDown handler, which no other input here has.
				xtbTischBearbNr = new XTextBox.XTextBox();
				xtbTischBearbNr.Name = "xtbTischBearbNr";
				xtbTischBearbNr.ForeColor = Color.FromArgb(53, 79, 112);
				xtbTischBearbNr.InsertMode = XTextBox.XTextBox.enumInsertMode.Overwrite;
				xtbTischBearbNr.DigitsPredecimal = 14;
				xtbTischBearbNr.DigitsDecimal = 0;
				xtbTischBearbNr.ShowGroupSeparator = false;
				xtbTischBearbNr.Font = fk;
				xtbTischBearbNr.Size = new System.Drawing.Size(133, 22);
				xtbTischBearbNr.Location = new System.Drawing.Point(50, 6);
				xtbTischBearbNr.Enter += new EventHandler(textBox_Enter);
				xtbTischBearbNr.Leave += new EventHandler(textBox_Leave);
				xtbTischBearbNr.MouseUp += new MouseEventHandler(textBox_MouseUp);
				xtbTischBearbNr.KeyDown += new KeyEventHandler(xtbTischBearbNr_KeyDown);
				xtbTischBearbNr.KeyUp += new KeyEventHandler(textBox_KeyUp);
				uGroupBoxTischBearb.Controls.Add(xtbTischBearbNr);

				lblLabelBearbText = new Label();
				lblLabelBearbText.Name = "lblLabelBearbText";
				lblLabelBearbText.Size = new System.Drawing.Size(45, 21);
				lblLabelBearbText.Location = new System.Drawing.Point(6, 9);
				lblLabelBearbText.Font = fk;
				lblLabelBearbText.Text = "Text";
				lblLabelBearbText.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblLabelBearbText);

				// Text input for labels, placed at the same spot as the number box. Its width is
				// panelRight.Width − 56, which is the 50 px left offset plus a 6 px right margin.
				// It is multiline and limited to 50 characters.
				tbLabelBearbText = new TextBox();
				tbLabelBearbText.Name = "tbLabelBearbText";
				tbLabelBearbText.ForeColor = Color.FromArgb(53, 79, 112);
				tbLabelBearbText.Size = new System.Drawing.Size(panelRight.Width - 56, 40);
				tbLabelBearbText.Location = new System.Drawing.Point(50, 6);
				tbLabelBearbText.Font = fk;
				tbLabelBearbText.MaxLength = 50;
				tbLabelBearbText.Multiline = true;
				tbLabelBearbText.Enter += new EventHandler(textBox_Enter);
				tbLabelBearbText.Leave += new EventHandler(textBox_Leave);
				tbLabelBearbText.MouseUp += new MouseEventHandler(textBox_MouseUp);
				tbLabelBearbText.KeyUp += new KeyEventHandler(textBox_KeyUp);
				uGroupBoxTischBearb.Controls.Add(tbLabelBearbText);
				// Puts the text box above xtbTischBearbNr in the z-order, since both occupy
				// (50,6).
				tbLabelBearbText.BringToFront();

				lblTischBearbBreite = new Label();
				lblTischBearbBreite.Name = "lblTischBearbBreite";
				lblTischBearbBreite.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbBreite.Size = new System.Drawing.Size(48, 21);
				lblTischBearbBreite.Location = new System.Drawing.Point(6, 39);
				lblTischBearbBreite.Font = fk;
				lblTischBearbBreite.Text = "Breite";
				lblTischBearbBreite.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbBreite);

				// Width and height inputs allow 3 integer digits and no minus sign, so values
				// range from 0 to 999.
				xtbTischBearbBreite = new XTextBox.XTextBox();
				xtbTischBearbBreite.Name = "xtbTischBearbBreite";
				xtbTischBearbBreite.ForeColor = Color.FromArgb(53, 79, 112);
				xtbTischBearbBreite.InsertMode = XTextBox.XTextBox.enumInsertMode.Overwrite;
				xtbTischBearbBreite.DigitsPredecimal = 3;
				xtbTischBearbBreite.DigitsDecimal = 0;
				xtbTischBearbBreite.ShowGroupSeparator = false;
				xtbTischBearbBreite.Font = fk;
				xtbTischBearbBreite.Size = new System.Drawing.Size(30, 22);
				xtbTischBearbBreite.Location = new System.Drawing.Point(55, 36);
				xtbTischBearbBreite.Enter += new EventHandler(textBox_Enter);
				xtbTischBearbBreite.Leave += new EventHandler(textBox_Leave);
				xtbTischBearbBreite.MouseUp += new MouseEventHandler(textBox_MouseUp);
				xtbTischBearbBreite.KeyUp += new KeyEventHandler(textBox_KeyUp);
				uGroupBoxTischBearb.Controls.Add(xtbTischBearbBreite);

				lblTischBearbHoehe = new Label();
				lblTischBearbHoehe.Name = "lblTischBearbHoehe";
				lblTischBearbHoehe.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbHoehe.Size = new System.Drawing.Size(44, 21);
				lblTischBearbHoehe.Location = new System.Drawing.Point(95, 39);
				lblTischBearbHoehe.Font = fk;
				lblTischBearbHoehe.Text = "Höhe";
				lblTischBearbHoehe.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbHoehe);

				xtbTischBearbHoehe = new XTextBox.XTextBox();
				xtbTischBearbHoehe.Name = "xtbTischBearbHoehe";
				xtbTischBearbHoehe.ForeColor = Color.FromArgb(53, 79, 112);
				xtbTischBearbHoehe.InsertMode = XTextBox.XTextBox.enumInsertMode.Overwrite;
				xtbTischBearbHoehe.DigitsPredecimal = 3;
				xtbTischBearbHoehe.DigitsDecimal = 0;
				xtbTischBearbHoehe.ShowGroupSeparator = false;
				xtbTischBearbHoehe.Font = fk;
				xtbTischBearbHoehe.Size = new System.Drawing.Size(30, 22);
				xtbTischBearbHoehe.Location = new System.Drawing.Point(140, 36);
				xtbTischBearbHoehe.Enter += new EventHandler(textBox_Enter);
				xtbTischBearbHoehe.Leave += new EventHandler(textBox_Leave);
				xtbTischBearbHoehe.MouseUp += new MouseEventHandler(textBox_MouseUp);
				xtbTischBearbHoehe.KeyUp += new KeyEventHandler(textBox_KeyUp);
				uGroupBoxTischBearb.Controls.Add(xtbTischBearbHoehe);

				lblTischBearbFore = new Label();
				lblTischBearbFore.Name = "lblTischBearbFore";
				lblTischBearbFore.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbFore.Size = new System.Drawing.Size(40, 21);
				lblTischBearbFore.Location = new System.Drawing.Point(6, 69);
				lblTischBearbFore.Font = fk;
				lblTischBearbFore.Text = "Fore";
				lblTischBearbFore.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbFore);

				// The fore colour picker and its label are not touched by the visibility block, so
				// they are shown for both buttons and labels.
				uColorPickerTischFore = new UltraColorPicker();
				uColorPickerTischFore.Name = "uColorPickerTischFore";
				uColorPickerTischFore.ForeColor = Color.FromArgb(53, 79, 112);
				uColorPickerTischFore.Size = new System.Drawing.Size(133, 22);
				uColorPickerTischFore.Location = new System.Drawing.Point(50, 66);
				uColorPickerTischFore.Font = fk;
				uGroupBoxTischBearb.Controls.Add(uColorPickerTischFore);

				lblTischBearbBack = new Label();
				lblTischBearbBack.Name = "lblTischBearbBack";
				lblTischBearbBack.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbBack.Size = new System.Drawing.Size(40, 21);
				lblTischBearbBack.Location = new System.Drawing.Point(6, 99);
				lblTischBearbBack.Font = fk;
				lblTischBearbBack.Text = "Back";
				lblTischBearbBack.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbBack);

				// The back colour picker is shown only for clsTischButton.
				uColorPickerTischBack = new UltraColorPicker();
				uColorPickerTischBack.Name = "uColorPickerTischBack";
				uColorPickerTischBack.ForeColor = Color.FromArgb(53, 79, 112);
				uColorPickerTischBack.Size = new System.Drawing.Size(133, 22);
				uColorPickerTischBack.Location = new System.Drawing.Point(50, 96);
				uColorPickerTischBack.Font = fk;
				uGroupBoxTischBearb.Controls.Add(uColorPickerTischBack);

				lblTischBearbFontSize = new Label();
				lblTischBearbFontSize.Name = "lblTischBearbFontSize";
				lblTischBearbFontSize.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbFontSize.Size = new System.Drawing.Size(65, 21);
				lblTischBearbFontSize.Location = new System.Drawing.Point(6, 129);
				lblTischBearbFontSize.Font = fk;
				lblTischBearbFontSize.Text = "Fontsize";
				lblTischBearbFontSize.BackColor = System.Drawing.Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbFontSize);

				// DropDownList restricts the choice to the integer sizes 8 through 20. At creation
				// SelectedIndex 6 selects 14.
				comboTischBearbFontSize = new ComboBox();
				comboTischBearbFontSize.Name = "comboTischBearbFontSize";
				comboTischBearbFontSize.ForeColor = Color.FromArgb(53, 79, 112);
				comboTischBearbFontSize.Size = new System.Drawing.Size(50, 24);
				comboTischBearbFontSize.Location = new System.Drawing.Point(75, 126);
				comboTischBearbFontSize.Font = fk;
				comboTischBearbFontSize.DropDownStyle = ComboBoxStyle.DropDownList;
				comboTischBearbFontSize.Items.Add(8);
				comboTischBearbFontSize.Items.Add(9);
				comboTischBearbFontSize.Items.Add(10);
				comboTischBearbFontSize.Items.Add(11);
				comboTischBearbFontSize.Items.Add(12);
				comboTischBearbFontSize.Items.Add(13);
				comboTischBearbFontSize.Items.Add(14);
				comboTischBearbFontSize.Items.Add(15);
				comboTischBearbFontSize.Items.Add(16);
				comboTischBearbFontSize.Items.Add(17);
				comboTischBearbFontSize.Items.Add(18);
				comboTischBearbFontSize.Items.Add(19);
				comboTischBearbFontSize.Items.Add(20);
				comboTischBearbFontSize.SelectedIndex = 6;
				uGroupBoxTischBearb.Controls.Add(comboTischBearbFontSize);

				// The bold checkbox sits right of the font-size combo at (135,126). It is made
				// visible only for non-button controls, when the combo is hidden.
				cbTischBearbFontBold = new CheckBox();
				cbTischBearbFontBold.Name = "cbTischBearbFontBold";
				cbTischBearbFontBold.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbFontBold.Font = fk;
				cbTischBearbFontBold.Text = "Fett";
				cbTischBearbFontBold.Location = new System.Drawing.Point(135, 126);
				cbTischBearbFontBold.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(cbTischBearbFontBold);

				cbTischBearbRund = new CheckBox();
				cbTischBearbRund.Name = "cbTischBearbRund";
				cbTischBearbRund.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbRund.Font = fk;
				cbTischBearbRund.Text = "Rund";
				cbTischBearbRund.AutoSize = true;
				cbTischBearbRund.Location = new System.Drawing.Point(6, 158);
				cbTischBearbRund.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(cbTischBearbRund);

				lblTischBearbWinkel = new Label();
				lblTischBearbWinkel.Name = "lblTischBearbWinkel";
				lblTischBearbWinkel.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbWinkel.Size = new System.Drawing.Size(50, 21);
				lblTischBearbWinkel.Location = new System.Drawing.Point(6, 181);
				lblTischBearbWinkel.Font = fk;
				lblTischBearbWinkel.Text = "Winkel ";
				lblTischBearbWinkel.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbWinkel);

				// A small-font hint beside the angle label.
				lblTischBearbWinkel2 = new Label();
				lblTischBearbWinkel2.Name = "lblTischBearbWinkel2";
				lblTischBearbWinkel2.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbWinkel2.Size = new System.Drawing.Size(75, 21);
				lblTischBearbWinkel2.Location = new System.Drawing.Point(56, 183);
				lblTischBearbWinkel2.Font = f;
				lblTischBearbWinkel2.Text = "(bis +/- 180°)";
				lblTischBearbWinkel2.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbWinkel2);

				// The angle input is the only one with AcceptMinus. With 3 integer digits it takes
				// values from −999 to 999; the ±180 range in the hint is not checked in this
				// method.
				xtbTischBearbWinkel = new XTextBox.XTextBox();
				xtbTischBearbWinkel.Name = "xtbTischBearbWinkel";
				xtbTischBearbWinkel.ForeColor = Color.FromArgb(53, 79, 112);
				xtbTischBearbWinkel.InsertMode = XTextBox.XTextBox.enumInsertMode.Overwrite;
				xtbTischBearbWinkel.AcceptMinus = true;
				xtbTischBearbWinkel.DigitsPredecimal = 3;
				xtbTischBearbWinkel.DigitsDecimal = 0;
				xtbTischBearbWinkel.ShowGroupSeparator = false;
				xtbTischBearbWinkel.Font = fk;
				xtbTischBearbWinkel.Size = new System.Drawing.Size(40, 22);
				xtbTischBearbWinkel.Location = new System.Drawing.Point(135, 178);
				xtbTischBearbWinkel.FormateXTextBox();
				xtbTischBearbWinkel.Enter += new EventHandler(textBox_Enter);
				xtbTischBearbWinkel.Leave += new EventHandler(textBox_Leave);
				xtbTischBearbWinkel.MouseUp += new MouseEventHandler(textBox_MouseUp);
				xtbTischBearbWinkel.KeyUp += new KeyEventHandler(textBox_KeyUp);
				uGroupBoxTischBearb.Controls.Add(xtbTischBearbWinkel);

				// Only this checkbox among the settings reacts to changes, through
				// cbTischBearbZusatz_CheckedChanged.
				cbTischBearbZusatz = new CheckBox();
				cbTischBearbZusatz.Name = "cbTischBearbZusatz";
				cbTischBearbZusatz.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbZusatz.Font = fk;
				cbTischBearbZusatz.Text = "Zusatzelement";
				cbTischBearbZusatz.AutoSize = true;
				cbTischBearbZusatz.Location = new System.Drawing.Point(6, 208);
				cbTischBearbZusatz.BackColor = Color.Transparent;
				cbTischBearbZusatz.CheckedChanged += new EventHandler(cbTischBearbZusatz_CheckedChanged);
				uGroupBoxTischBearb.Controls.Add(cbTischBearbZusatz);

				// AutoSize with embedded "\n" breaks gives a three-line note above the transfer
				// checkboxes.
				lblTischBearbUebern = new Label();
				lblTischBearbUebern.Name = "lblTischBearbUebern";
				lblTischBearbUebern.ForeColor = Color.FromArgb(53, 79, 112);
				lblTischBearbUebern.AutoSize = true;
				lblTischBearbUebern.Location = new System.Drawing.Point(6, 245);
				lblTischBearbUebern.Font = f;
				lblTischBearbUebern.Text = "Folgende Einstellungen auf mehrere \nTische/ Labels anwenden (nach 'OK' \nauf weitere Tische/Labels klicken):";
				lblTischBearbUebern.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(lblTischBearbUebern);

				// Master checkbox for the transfer options below. Its change is handled by
				// cbTischBearbUebernAlleKeine_CheckedChanged.
				cbTischBearbUebernAlleKeine = new CheckBox();
				cbTischBearbUebernAlleKeine.Name = "cbTischBearbUebernAlleKeine";
				cbTischBearbUebernAlleKeine.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbUebernAlleKeine.Font = new Font(f.SystemFontName, 8, FontStyle.Bold);
				cbTischBearbUebernAlleKeine.Text = "Alle/keine";
				cbTischBearbUebernAlleKeine.AutoSize = true;
				cbTischBearbUebernAlleKeine.Location = new System.Drawing.Point(6, 290);
				cbTischBearbUebernAlleKeine.BackColor = Color.Transparent;
				cbTischBearbUebernAlleKeine.CheckedChanged += new EventHandler(cbTischBearbUebernAlleKeine_CheckedChanged);
				uGroupBoxTischBearb.Controls.Add(cbTischBearbUebernAlleKeine);

				// The transfer checkboxes are stacked 20 px apart from y = 310 to 370. Size and
				// Rund/Winkel apply only to buttons; Farben and Schriftgröße are relabelled per
				// type further down.
				cbTischBearbUebernSize = new CheckBox();
				cbTischBearbUebernSize.Name = "cbTischBearbUebernSize";
				cbTischBearbUebernSize.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbUebernSize.Font = f;
				cbTischBearbUebernSize.Text = "Größe";
				cbTischBearbUebernSize.AutoSize = true;
				cbTischBearbUebernSize.Location = new System.Drawing.Point(6, 310);
				cbTischBearbUebernSize.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(cbTischBearbUebernSize);

				cbTischBearbUebernColors = new CheckBox();
				cbTischBearbUebernColors.Name = "cbTischBearbUebernColors";
				cbTischBearbUebernColors.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbUebernColors.Font = f;
				cbTischBearbUebernColors.Text = "Farben";
				cbTischBearbUebernColors.AutoSize = true;
				cbTischBearbUebernColors.Location = new System.Drawing.Point(6, 330);
				cbTischBearbUebernColors.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(cbTischBearbUebernColors);

				cbTischBearbUebernFontSizeBold = new CheckBox();
				cbTischBearbUebernFontSizeBold.Name = "cbTischBearbUebernFontSizeBold";
				cbTischBearbUebernFontSizeBold.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbUebernFontSizeBold.Font = f;
				cbTischBearbUebernFontSizeBold.Text = "Schriftgröße";
				cbTischBearbUebernFontSizeBold.AutoSize = true;
				cbTischBearbUebernFontSizeBold.Location = new System.Drawing.Point(6, 350);
				cbTischBearbUebernFontSizeBold.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(cbTischBearbUebernFontSizeBold);

				cbTischBearbUebernRundWinkel = new CheckBox();
				cbTischBearbUebernRundWinkel.Name = "cbTischBearbUebernRundWinkel";
				cbTischBearbUebernRundWinkel.ForeColor = Color.FromArgb(53, 79, 112);
				cbTischBearbUebernRundWinkel.Font = f;
				cbTischBearbUebernRundWinkel.Text = "Rund, Winkel";
				cbTischBearbUebernRundWinkel.AutoSize = true;
				cbTischBearbUebernRundWinkel.Location = new System.Drawing.Point(6, 370);
				cbTischBearbUebernRundWinkel.BackColor = Color.Transparent;
				uGroupBoxTischBearb.Controls.Add(cbTischBearbUebernRundWinkel);

				// Buttons are 48 px high and span the box width minus 6 px on each side. OK starts
				// 108 px above the box bottom, Abbrechen 54 px above it. With a 600 px box, OK
				// covers 492–540 and Abbrechen 546–594, leaving 6 px gaps.
				btnTischBearbOK = new Button();
				btnTischBearbOK.Name = "btnTischBearbOK";
				btnTischBearbOK.FlatStyle = FlatStyle.Flat;
				btnTischBearbOK.BackColor = Color.SteelBlue;
				btnTischBearbOK.ForeColor = Color.White;
				btnTischBearbOK.Size = new System.Drawing.Size(uGroupBoxTischBearb.Width - 12, 48);
				btnTischBearbOK.Location = new System.Drawing.Point(6, uGroupBoxTischBearb.Height - 108);
				btnTischBearbOK.Text = "OK";
				btnTischBearbOK.Font = fk;
				btnTischBearbOK.Click += new System.EventHandler(btnTischBearbOK_Click);
				uGroupBoxTischBearb.Controls.Add(btnTischBearbOK);

				btnTischBearbAbbrechen = new Button();
				btnTischBearbAbbrechen.Name = "btnTischBearbAbbrechen";
				btnTischBearbAbbrechen.FlatStyle = FlatStyle.Flat;
				btnTischBearbAbbrechen.BackColor = Color.SteelBlue;
				btnTischBearbAbbrechen.ForeColor = Color.White;
				btnTischBearbAbbrechen.Size = new System.Drawing.Size(uGroupBoxTischBearb.Width - 12, 48);
				btnTischBearbAbbrechen.Location = new System.Drawing.Point(6, 486);
				btnTischBearbAbbrechen.Location = new System.Drawing.Point(6, uGroupBoxTischBearb.Height - 54);
				btnTischBearbAbbrechen.Text = "Abbrechen";
				btnTischBearbAbbrechen.Font = fk;
				btnTischBearbAbbrechen.Click += new System.EventHandler(btnTischBearbAbbrechen_Click);
				uGroupBoxTischBearb.Controls.Add(btnTischBearbAbbrechen);

				// Added to panelRight only once. This is why the disabling loop below can single
				// it out by reference.
				panelRight.Controls.Add(uGroupBoxTischBearb);
			}

			// Alles ausblenden, ausser das was für TischButton/ TischLabel nötig ist
			lblTischBearbNr.Visible = ctrlAktuell is clsTischButton;
			// Number versus free text decides whether a clsTischButton or another control is
			// edited. Both sets occupy the same screen spot, so exactly one of them is visible.
			xtbTischBearbNr.Visible = ctrlAktuell is clsTischButton;
			lblLabelBearbText.Visible = !(ctrlAktuell is clsTischButton);
			tbLabelBearbText.Visible = !(ctrlAktuell is clsTischButton);

			lblTischBearbNr.Visible = ctrlAktuell is clsTischButton;
			xtbTischBearbNr.Visible = ctrlAktuell is clsTischButton;
			// Size, back colour, font size, Rund, Winkel and Zusatz exist only for buttons. Fore
			// colour and the Farben/Schriftgröße transfer boxes are shown for both types; the bold
			// box is the reverse and is shown only for non-buttons.
			lblTischBearbBreite.Visible = ctrlAktuell is clsTischButton;
			xtbTischBearbBreite.Visible = ctrlAktuell is clsTischButton;
			lblTischBearbHoehe.Visible = ctrlAktuell is clsTischButton;
			xtbTischBearbHoehe.Visible = ctrlAktuell is clsTischButton;
			lblTischBearbBack.Visible = ctrlAktuell is clsTischButton;
			uColorPickerTischBack.Visible = ctrlAktuell is clsTischButton;
			lblTischBearbFontSize.Visible = ctrlAktuell is clsTischButton;
			comboTischBearbFontSize.Visible = ctrlAktuell is clsTischButton;
			cbTischBearbRund.Visible = ctrlAktuell is clsTischButton;
			lblTischBearbWinkel.Visible = ctrlAktuell is clsTischButton;
			lblTischBearbWinkel2.Visible = ctrlAktuell is clsTischButton;
			xtbTischBearbWinkel.Visible = ctrlAktuell is clsTischButton;
			cbTischBearbRund.Visible = ctrlAktuell is clsTischButton;
			cbTischBearbZusatz.Visible = ctrlAktuell is clsTischButton;
			cbTischBearbFontBold.Visible = !(ctrlAktuell is clsTischButton);
			// The size and Rund/Winkel transfer options are hidden for labels, because those
			// settings are not offered for them.
			cbTischBearbUebernSize.Visible = ctrlAktuell is clsTischButton;
			cbTischBearbUebernRundWinkel.Visible = ctrlAktuell is clsTischButton;

			// Werte setzen
			if (ctrlAktuell is clsTischButton)
			{
				// The number comes from the button's Text. FormateXTextBox is called after setting
				// it so the field shows in the box's own format.
				xtbTischBearbNr.Text = ctrlAktuell.Text;
				xtbTischBearbNr.FormateXTextBox();
				// Size and colours are read from the SizeOrig, ForecolorOrig and BackcolorOrig
				// properties, not from the control's current Size, ForeColor and BackColor.
				xtbTischBearbBreite.Text = ((clsTischButton)ctrlAktuell).SizeOrig.Width.ToString();
				xtbTischBearbHoehe.Text = ((clsTischButton)ctrlAktuell).SizeOrig.Height.ToString();
				uColorPickerTischFore.Value = ((clsTischButton)ctrlAktuell).ForecolorOrig;
				uColorPickerTischBack.Value = ((clsTischButton)ctrlAktuell).BackcolorOrig;

				// Finds the combo item equal to the font size truncated to int. For example, 12.75
				// pt gives 12 and selects item 12; the loop stops at the first match.
				foreach (Object s in comboTischBearbFontSize.Items)
				{
					if (Convert.ToInt32(s) == (int)ctrlAktuell.Font.Size)
					{
						comboTischBearbFontSize.SelectedItem = s;
						break;
					}
				}
				if (comboTischBearbFontSize.SelectedItem == null) comboTischBearbFontSize.SelectedIndex = 0;

				// Rund, Winkel and Zusatzelement are copied straight from the button's properties.
				// The Winkel number is converted with ToString into the angle box.
				cbTischBearbRund.Checked = ((clsTischButton)ctrlAktuell).Rund;
				xtbTischBearbWinkel.Text = ((clsTischButton)ctrlAktuell).Winkel.ToString();
				cbTischBearbZusatz.Checked = ((clsTischButton)ctrlAktuell).Zusatzelement;
				// These captions are reset on each button call, because the label branch renames
				// the same reused checkboxes to Farbe and Fett.
				cbTischBearbUebernColors.Text = "Farben";
				cbTischBearbUebernFontSizeBold.Text = "Schriftgröße";
			}
			else
			{
				// TischLabel
				tbLabelBearbText.Text = ctrlAktuell.Text;
				// For labels only text, fore colour and bold are loaded, taken from the live
				// ForeColor and Font. The hidden button fields keep whatever values they had from
				// an earlier call.
				uColorPickerTischFore.Value = ctrlAktuell.ForeColor;
				cbTischBearbFontBold.Checked = ctrlAktuell.Font.Bold;
				cbTischBearbUebernColors.Text = "Farbe";
				cbTischBearbUebernFontSizeBold.Text = "Fett";
			}

			// Ctrl im TischPanel unklickbar machen
			RaumAktuell.TischPanel.Enabled = false;
			// Every other child of panelRight is disabled, and the TischPanel just above as well.
			// This means only this box takes input while editing; re-enabling is left to whoever
			// closes the box.
			foreach (Control c in panelRight.Controls)
			{
				if (c != uGroupBoxTischBearb) c.Enabled = false;
			}

			// Alle/keine unchecken
			TischBearbUebernAlleCheckenUnchecken(false);

			// aktivieren
			uGroupBoxTischBearb.Visible = true;
			// BringToFront lifts the box above uGroupBoxTisch, which it overlaps because both
			// share the same bottom edge. DoEvents then processes pending messages, including the
			// repaint, before the status change and focus.
			uGroupBoxTischBearb.BringToFront();
			Application.DoEvents();

			// TischMenuStatus enum
			TischMenuStatus = enumTischMenuStatus.TischLabelInBearbeitung;

			// The focus is set only for buttons. For labels the focus is not moved here.
			if (ctrlAktuell is clsTischButton)
			{
				//Focus auf erstes Feld & alles drinn markieren
				xtbTischBearbNr.Focus();
				// Selecting all text in the overwrite-mode number box means the first keystrokes
				// replace the whole old number.
				xtbTischBearbNr.SelectAll();
			}
		}
		#endregion
	}
}
