/*
 * Handles the filter controls of the form's selection area: checkable list views inside the
 * drop-down buttons for IK, Lager, Motive, RgArten and ZA, the chip options drop-down, and grid
 * popups for picking articles and table groups. The list views follow one pattern. Each activation
 * is counted in the shared iULVcount field, and only clicks after the first one toggle a check
 * box. Leave resets that count, and in most lists item 0 works as an all/none switch. When a
 * drop-down closes, its ClosedUp handler reads the check states back into a caption, and three of
 * them also colour the button red when the filter narrows the result. The article popup is built
 * in code: ultraGridArtikel_Initialize creates and wires the grid, ultraGridArtikel_refresh loads
 * the rows, and picking a row appends its article number to tbArtikel.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using BtLib;
using Infragistics.Win.UltraWinGrid;
using Pervasive.Data.SqlClient;

using Infragistics.Win.Misc;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using kalog;
using Infragistics.Win.UltraWinListView;
using System.Data.Common;
using Microsoft.Win32;
using System.Drawing.Printing;
using Stimulsoft.Report.Print;
using Stimulsoft.Report;
using Stimulsoft.Report.Export;
using System.Diagnostics.Eventing.Reader;
using PopupControlContainer = Infragistics.Win.Misc.UltraPopupControlContainer;
using Exception = System.Exception;


namespace ZENLAVIO {
    public partial class formZENLAVIO : Form {

        #region Controls - Interne Konten
        /// <summary>
        /// Every activation is cancelled, so the list view's own handling never runs and the check
        /// state is flipped here instead. The first activation since the last Leave does not
        /// toggle, because iULVcount is still 0 then. All five list views in this file share the
        /// same counter, so one list continues the count left by another until a Leave resets it.
        /// </summary>
        private void ulvIK_ItemActivating(object sender, ItemActivatingEventArgs e) {
            if (iULVcount > 0) {
                if (e.Item.CheckState == CheckState.Checked) e.Item.CheckState = CheckState.Unchecked;
                else e.Item.CheckState = CheckState.Checked;
            }
            iULVcount++;
            e.Cancel = true;
        }

        /// <summary>
        /// Item 0 is the all/none entry, and changing it copies its state to every other item.
        /// Those assignments raise this event again for items 1 and up, which the index check
        /// ignores, so there is no recursion. Changing a single item does not update item 0.
        /// </summary>
        private void ulvIK_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e) {
            if (e.Item.Index == 0) {
                for (int i = 1; i < ulvIK.Items.Count; i++) {   //alle Konten setzen
                    ulvIK.Items[i].CheckState = ulvIK.Items[0].CheckState;
                }
            }
        }

        /// <summary>
        /// Resetting the shared counter makes the next activation in this or any other list view a
        /// non-toggling one again.
        /// </summary>
        private void ulvIK_Leave(object sender, EventArgs e) {
            iULVcount = 0;
        }

        /// <summary>
        /// Builds the caption from items 1 and up, using each checked item's Key. Example: keys 10,
        /// 20, 30 with 10 and 30 checked give "10, 30, ", which becomes "Interne Konten: 10, 30".
        /// If every item is checked the caption says Alle. If none is, or the list holds only item
        /// 0, it says Keine.
        /// </summary>
        private void uDropDownBtnIK_ClosedUp(object sender, EventArgs e) {
            string Text = string.Empty;
            bool bAlle = true;
            bool bKeine = true;

            //ULVendex 0 wird nicht berücksichtigt
            for (int i = 1; i < ulvIK.Items.Count; i++) {
                if (ulvIK.Items[i].CheckState == CheckState.Checked) {
                    Text += ulvIK.Items[i].Key + ", ";
                    bKeine = false;
                }
                else {
                    bAlle = false;
                }
            }
            if (bKeine) {
                uDropDownBtnIK.Text = "Interne Konten: Keine";
            }
            else {
                if (bAlle)
                    uDropDownBtnIK.Text = "Interne Konten: Alle";
                else {
                    // Strips the trailing ", ". This branch runs only after at least one item was
                    // checked, so Text is never shorter than two characters here.
                    Text = Text.Remove(Text.Length - 2);
                    uDropDownBtnIK.Text = "Interne Konten: " + Text;
                }
            }
            // The tooltip repeats the caption, so a long account list that is cut off on the
            // button can still be read in full.
            tooltipIK.SetToolTip(uDropDownBtnIK, uDropDownBtnIK.Text);
        }
        #endregion
        #region Controls Lager-Filter



        /// <summary>
        /// Same toggle scheme as ulvIK_ItemActivating, using the same shared iULVcount.
        /// </summary>
        private void ulvLager_ItemActivating(object sender, ItemActivatingEventArgs e) {
            if (iULVcount > 0) {
                if (e.Item.CheckState == CheckState.Checked) e.Item.CheckState = CheckState.Unchecked;
                else e.Item.CheckState = CheckState.Checked;
            }
            iULVcount++;
            e.Cancel = true;
        }

        /// <summary>
        /// Same all/none behaviour as the IK list: only item 0 propagates its state.
        /// </summary>
        private void ulvLager_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e) {
            if (e.Item.Index == 0) {
                for (int i = 1; i < ulvLager.Items.Count; i++) {   //alle setzen
                    ulvLager.Items[i].CheckState = ulvLager.Items[0].CheckState;
                }
            }
        }

        private void ulvLager_Leave(object sender, EventArgs e) {
            iULVcount = 0;
        }
        /// <summary>
        /// Builds the caption like uDropDownBtnIK_ClosedUp and also colours the button. It turns
        /// red for Keine or a partial selection and takes the form's own ForeColor only when every
        /// item is checked, so a narrowing warehouse filter stands out.
        /// </summary>
        private void uDropDownBtnLager_ClosedUp(object sender, EventArgs e) {
            string Text = string.Empty;
            bool bAlle = true;
            bool bKeine = true;


            for (int i = 1; i < ulvLager.Items.Count; i++) {
                if (ulvLager.Items[i].CheckState == CheckState.Checked) {
                    Text += ulvLager.Items[i].Key + ", ";
                    bKeine = false;
                }
                else {
                    bAlle = false;
                }
            }
            if (bKeine) {
                uDropDownBtnLager.Text = "Lager Kriterien: Keine";
                uDropDownBtnLager.Appearance.ForeColor = Color.Red;
            }
            else {
                if (bAlle) {
                    uDropDownBtnLager.Text = "Lager Kriterien: Alle";
                    uDropDownBtnLager.Appearance.ForeColor = this.ForeColor;
                }
                else {
                    Text = Text.Remove(Text.Length - 2);
                    uDropDownBtnLager.Text = "Lager Kriterien: " + Text;
                    uDropDownBtnLager.Appearance.ForeColor = Color.Red;
                }
            }
            tooltipLager.SetToolTip(uDropDownBtnLager, uDropDownBtnLager.Text);
        }
        /// <summary>
        /// Enables the hour field only while the box is checked and focuses it so the value can be
        /// typed at once. Unchecking disables the field but leaves its text in place.
        /// </summary>
        private void ucbStundenintervall_CheckedChanged(object sender, EventArgs e) {
            if (((UltraCheckEditor)sender).Checked) {
                xtbStunden.Enabled = true;
                xtbStunden.Focus();
            }
            else {
                xtbStunden.Enabled = false;
            }
        }
        #endregion
        #region Controls - Motive

        /// <summary>
        /// Same toggle scheme as the other list views, sharing iULVcount.
        /// </summary>
        private void ulvMotive_ItemActivating(object sender, ItemActivatingEventArgs e) {
            if (iULVcount > 0) {
                if (e.Item.CheckState == CheckState.Checked) e.Item.CheckState = CheckState.Unchecked;
                else e.Item.CheckState = CheckState.Checked;
            }
            iULVcount++;
            e.Cancel = true;
        }

        private void ulvMotive_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e) {
            if (e.Item.Index == 0) {
                for (int i = 1; i < ulvMotive.Items.Count; i++) {   //alle  setzen
                    ulvMotive.Items[i].CheckState = ulvMotive.Items[0].CheckState;
                }
            }
        }

        private void ulvMotive_Leave(object sender, EventArgs e) {
            iULVcount = 0;
        }
        /// <summary>
        /// Unlike the other lists, the caption uses each item's Text rather than its Key.
        /// </summary>
        private void uDropDownBtnMotive_ClosedUp(object sender, EventArgs e) {
            string Text = string.Empty;
            bool bAlle = true;
            bool bKeine = true;

            //ULVendex 0 wird nicht berücksichtigt
            for (int i = 1; i < ulvMotive.Items.Count; i++) {
                if (ulvMotive.Items[i].CheckState == CheckState.Checked) {
                    Text += ulvMotive.Items[i].Text + ", ";
                    bKeine = false;
                }
                else {
                    bAlle = false;
                }
            }
            // The Keine branch also needs more than item 0. With only item 0 present, bKeine and
            // bAlle both stay true, so the caption reads Alle in the normal colour.
            if (bKeine && ulvMotive.Items.Count > 1) {
                uDropDownBtnMotive.Text = "Motive: Keine";
                uDropDownBtnMotive.Appearance.ForeColor = Color.Red;
            }
            else {
                if (bAlle) {
                    uDropDownBtnMotive.Text = "Motive: Alle";
                    uDropDownBtnMotive.Appearance.ForeColor = this.ForeColor;
                }
                else {
                    Text = Text.Remove(Text.Length - 2);
                    uDropDownBtnMotive.Text = "Motive: " + Text;
                    uDropDownBtnMotive.Appearance.ForeColor = Color.Red;
                }
            }
            tooltipMotive.SetToolTip(uDropDownBtnMotive, uDropDownBtnMotive.Text);
        }
        #endregion
        #region Controls - Rechnungsarten
        /// <summary>
        /// Same toggle scheme as the other list views. This list has no all entry handled here, and
        /// every item is a real choice.
        /// </summary>
        private void ulvRgArten_ItemActivating(object sender, ItemActivatingEventArgs e) {
            if (iULVcount > 0) {
                if (e.Item.CheckState == CheckState.Checked) e.Item.CheckState = CheckState.Unchecked;
                else e.Item.CheckState = CheckState.Checked;
            }
            iULVcount++;
            e.Cancel = true;
        }

        private void ulvRgArten_Leave(object sender, EventArgs e) {
            iULVcount = 0;
        }

        /// <summary>
        /// Reads exactly items 0, 1 and 2 by index, so the list must hold at least three items in
        /// that order. Example: items 0 and 2 checked give "Normale Rg, Sammel-Rg", and nothing
        /// checked gives "Keine Rechnungsarten". The caption has no prefix, and colour and tooltip
        /// stay unchanged.
        /// </summary>
        private void uDropDownBtnRgArten_ClosedUp(object sender, EventArgs e) {
            string Text = string.Empty;

            if (ulvRgArten.Items[0].CheckState == CheckState.Checked) Text += "Normale Rg, ";
            if (ulvRgArten.Items[1].CheckState == CheckState.Checked) Text += "LS, ";
            if (ulvRgArten.Items[2].CheckState == CheckState.Checked) Text += "Sammel-Rg, ";

            if (Text == string.Empty) Text = "Keine Rechnungsarten";
            else Text = Text.Remove(Text.Length - 2);
            uDropDownBtnRgArten.Text = Text;
        }

        #endregion
        #region Controls - Zahlungsarten
        private void ulvZA_ItemActivating(object sender, ItemActivatingEventArgs e) {
            if (iULVcount > 0) {
                if (e.Item.CheckState == CheckState.Checked) e.Item.CheckState = CheckState.Unchecked;
                else e.Item.CheckState = CheckState.Checked;
            }
            iULVcount++;
            e.Cancel = true;
        }

        private void ulvZA_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e) {
            if (e.Item.Index == 0) {
                for (int i = 1; i < ulvZA.Items.Count; i++) {   //alle setzen
                    ulvZA.Items[i].CheckState = ulvZA.Items[0].CheckState;
                }
            }
        }

        private void ulvZA_Leave(object sender, EventArgs e) {
            iULVcount = 0;
        }
        /// <summary>
        /// Same caption and colour rules as the Lager button.
        /// </summary>
        private void uDropDownBtnZA_ClosedUp(object sender, EventArgs e) {
            string Text = string.Empty;
            bool bAlle = true;
            bool bKeine = true;

            //ULVendex 0 wird nicht berücksichtigt
            for (int i = 1; i < ulvZA.Items.Count; i++) {
                if (ulvZA.Items[i].CheckState == CheckState.Checked) {
                    Text += ulvZA.Items[i].Key + ", ";
                    bKeine = false;
                }
                else {
                    bAlle = false;
                }
            }
            if (bKeine) {
                uDropDownBtnZA.Text = "Zahlungsarten: Keine";
                uDropDownBtnZA.Appearance.ForeColor = Color.Red;
            }
            else {
                if (bAlle) {
                    uDropDownBtnZA.Text = "Zahlungsarten: Alle";
                    uDropDownBtnZA.Appearance.ForeColor = this.ForeColor;
                }
                else {
                    Text = Text.Remove(Text.Length - 2);
                    uDropDownBtnZA.Text = "Zahlungsarten: " + Text;
                    uDropDownBtnZA.Appearance.ForeColor = Color.Red;
                }
            }
            // Instead of calling SetToolTip, the caption becomes the title of toolTipInfoZA.
            toolTipInfoZA.ToolTipTitle = uDropDownBtnZA.Text;
        }

        /// <summary>
        /// Shows the tooltip only while the button is enabled. MouseLeave then hides whatever
        /// tooltip the manager is showing.
        /// </summary>
        private void uDropDownBtnZA_MouseHover(object sender, EventArgs e) {
            if (uDropDownBtnZA.Enabled)
                ultraToolTipManager1.ShowToolTip(uDropDownBtnZA);
        }

        private void uDropDownBtnZA_MouseLeave(object sender, EventArgs e) {
            ultraToolTipManager1.HideToolTip();
        }
        #endregion

        #region Controls - Chip Infos

        /// <summary>
        /// Runs every time before the chip options open, so the enabled and visible states always
        /// match the radio button chosen at that moment. tbChipPreisKat, tbChipBenutzerKat,
        /// tbChipKostenstelle and ucbChipNurAbbuchungen can be edited only in rb2Chipdetails mode.
        /// An option hidden in the current mode is also unchecked, so no invisible setting stays
        /// active.
        /// </summary>
        private void uDropDownBtnChip_DroppingDown(object sender, CancelEventArgs e) {
            tbChipPreisKat.Enabled = rb2Chipdetails.Checked;
            tbChipBenutzerKat.Enabled = rb2Chipdetails.Checked;
            tbChipKostenstelle.Enabled = rb2Chipdetails.Checked;
            ucbChipNurAbbuchungen.Enabled = rb2Chipdetails.Checked;
            ucbChipAndere_ZA_beruecksichtigen.Visible = rb2Chipgruppen.Checked;
            if (!rb2Chipgruppen.Checked) ucbChipAndere_ZA_beruecksichtigen.Checked = false;

            // The same check box gets a different caption per mode. If neither radio button is
            // checked, it keeps its previous text.
            if (rb2Chipdetails.Checked) {
                ucbChipAusgabeArtikel.Text = "Ausgabe mit Rg-Positionen";
            }
            if (rb2Chipgruppen.Checked) {
                ucbChipAusgabeArtikel.Text = "Ausgabe pro Artikel";
            }
            ucbChipAusgabeArtikelGesamt.Visible = rb2Chipdetails.Checked;
            if (!rb2Chipdetails.Checked) ucbChipAusgabeArtikelGesamt.Checked = false;
        }

        /// <summary>
        /// Colours the button red as soon as any listed text field holds text or any listed check
        /// box is checked. When all of them are empty, it goes back to the colour 53, 79, 112,
        /// which the article grid also uses for its text. Disabled fields still count, because only
        /// Text and Checked are tested.
        /// </summary>
        private void uDropDownBtnChip_ClosedUp(object sender, EventArgs e) {

            if (tbChipGruppe.Text == string.Empty && tbChipBenutzerNr.Text == string.Empty && tbChipPersonalNr.Text == string.Empty && tbChipSerienNr.Text == string.Empty &&
                tbChipPreisKat.Text == string.Empty && tbChipBenutzerKat.Text == string.Empty && tbChipKostenstelle.Text == string.Empty &&
                ucbChipNurAufwertungen.Checked == false && ucbChipNurAbbuchungen.Checked == false && ucbChipNurGeloeschte.Checked == false && ucbChipNurNichtAbbuchen.Checked == false &&
                ucbChipNurAbbuchen.Checked == false && ucbChipAusgabeChip.Checked == false && ucbChipAusgabeArtikel.Checked == false && ucbChipAndere_ZA_beruecksichtigen.Checked == false) {
                uDropDownBtnChip.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            }
            else {
                uDropDownBtnChip.Appearance.ForeColor = Color.Red;
            }

        }

        /// <summary>
        /// Shows the manager's tooltip for this radio button while the mouse rests on it, and
        /// MouseLeave hides it again.
        /// </summary>
        private void rb2Minusbons_MouseHover(object sender, EventArgs e) {
            ultraToolTipManager1.ShowToolTip(rb2Minusbons);
        }

        private void rb2Minusbons_MouseLeave(object sender, EventArgs e) {
            ultraToolTipManager1.HideToolTip();
        }



        #endregion

        #region Controls - UltraGrid-Popup für Artikel
        /// <summary>
        /// Builds the article popup in code. The grid is created and added to the form, and its
        /// handlers are attached. It then becomes the PopupControl of upccArtikel, which is set as
        /// the button's PopupItemProvider, so opening the button shows the grid. The grid must
        /// exist before it is handed to the container.
        /// </summary>
        private void ultraGridArtikel_Initialize() {

            ultraGridArtikel = new UltraGrid();
            this.Controls.Add(ultraGridArtikel);

            ultraGridArtikel.InitializeLayout += new InitializeLayoutEventHandler(ultraGridArtikel_InitializeLayout);
            ultraGridArtikel.KeyDown += new KeyEventHandler(ultraGridArtikel_KeyDown);
            ultraGridArtikel.DoubleClickRow += new DoubleClickRowEventHandler(ultraGridArtikel_DoubleClickRow);
            ultraGridArtikel.ClickCellButton += new CellEventHandler(ultraGridArtikel_ClickCellButton);

            upccArtikel.PopupControl = ultraGridArtikel;
            upccArtikel.Opened += new EventHandler(upccArtikel_Opened);



            uDropDownBtnArtikel.PopupItemProvider = upccArtikel;
        }

        /// <summary>
        /// Fires when a data source is bound, as in ultraGridArtikel_refresh. The column indexes 0
        /// to 4 follow the SELECT list of that query: Nr, Bezeichnung, Preis_1, WG, EK_Artikel.
        /// Changing the order or number of its columns shifts every setting below.
        /// </summary>
        private void ultraGridArtikel_InitializeLayout(object sender, InitializeLayoutEventArgs e) {
            ultraGridArtikel.Size = new Size(540, 500);

            ultraGridArtikel.Font = new Font("Microsoft Sans Serif", 10);
            ultraGridArtikel.DisplayLayout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            ultraGridArtikel.DisplayLayout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
            ultraGridArtikel.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.FromArgb(251, 230, 148);
            ultraGridArtikel.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;  // die Größe des Grids wird durch AutoFit an die Einstellungenvon Spalte angepasst
            ultraGridArtikel.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;  // die Datensätze dürfen nicht zugefügt werden
            ultraGridArtikel.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed;  // die Spalte dürfen nicht bewegt werden
            ultraGridArtikel.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.NotAllowed;  // die Spalte dürfen nicht ausgetauscht werden
            ultraGridArtikel.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;  // die Datensätze dürfen nicht gelöscht werden
            ultraGridArtikel.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;  // die Datensätze dürfen nicht überschreiben werden
            ultraGridArtikel.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect;  // beim Klick auf eine Zelle wird die Reihe selektiert
            ultraGridArtikel.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;  // bei der Selektierung der Headerzellen wird die Grid nach ich sortiert
            ultraGridArtikel.DisplayLayout.Override.CellMultiLine = DefaultableBoolean.False;  // der Text innerhalb der Spalte kann nicht umgebrochen werden
            ultraGridArtikel.DisplayLayout.Override.FilterOperandStyle = FilterOperandStyle.UseColumnEditor;  // Der Operand wird mit dem Editor der Spalte eingegeben
            ultraGridArtikel.DisplayLayout.Override.FilterUIType = FilterUIType.FilterRow;  // Filter als Zeile
            ultraGridArtikel.DisplayLayout.Override.RowSelectors = DefaultableBoolean.True;  // Links in der Reihe ist ein kleines Dreieck, das angezeigt wird, die Reihenauswahl.
            // Limits the filter row's operator list to these five operators.
            ultraGridArtikel.DisplayLayout.Override.FilterOperatorDropDownItems = FilterOperatorDropDownItems.Contains | FilterOperatorDropDownItems.Equals |
                FilterOperatorDropDownItems.StartsWith | FilterOperatorDropDownItems.LessThanOrEqualTo | FilterOperatorDropDownItems.GreaterThanOrEqualTo;
            // With row selection switched off, only the active row marks the current article for
            // Enter and double-click.
            ultraGridArtikel.DisplayLayout.Override.SelectTypeRow = SelectType.None;  // Reihen werden nicht ausgewählt
            ultraGridArtikel.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;  // die Reihen werden bis zur letzten Reihe verschoben
            ultraGridArtikel.DisplayLayout.ScrollBarLook.ShowMinMaxButtons = DefaultableBoolean.True;  // es wird am Ende der Zelle verschoben
            ultraGridArtikel.DisplayLayout.ScrollStyle = ScrollStyle.Immediate;  // die Ansicht der Grid wird sofort umgestellt, wenn der Artikel ist gelöscht oder seine Position hat geändert

            // Default filter operators: Nr, Preis_1 and WG keep values at or above the typed one,
            // Bezeichnung matches a substring, and EK_Artikel matches exactly. Example: typing 500
            // in the Nr filter shows articles 500 and up.
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[0].FilterOperatorDefaultValue = FilterOperatorDefaultValue.GreaterThanOrEqualTo;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[1].FilterOperatorDefaultValue = FilterOperatorDefaultValue.Contains;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[2].FilterOperatorDefaultValue = FilterOperatorDefaultValue.GreaterThanOrEqualTo;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[3].FilterOperatorDefaultValue = FilterOperatorDefaultValue.GreaterThanOrEqualTo;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[4].FilterOperatorDefaultValue = FilterOperatorDefaultValue.Equals;

            ultraGridArtikel.DisplayLayout.Bands[0].Columns[0].Width = 90;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[1].Width = 180;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[2].Width = 90;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[3].Width = 90;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[4].Width = 90;

            ultraGridArtikel.DisplayLayout.Bands[0].Columns[0].CellAppearance.TextHAlign = HAlign.Right;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[2].CellAppearance.TextHAlign = HAlign.Right;
            // Shows Preis_1 with thousands grouping and two decimals, using the current culture's
            // separators. Under a German culture, 1234.5 appears as 1.234,50.
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[2].Format = "#,0.00";
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[3].CellAppearance.TextHAlign = HAlign.Right;

            // The bit column EK_Artikel gets no operator button, so it always filters by equality
            // through its own column editor.
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[4].FilterOperatorLocation = FilterOperatorLocation.Hidden;
            ultraGridArtikel.DisplayLayout.Bands[0].Columns[4].FilterOperandStyle = FilterOperandStyle.UseColumnEditor;
        }

        /// <summary>
        /// Enter on an active row acts as a double click and appends its Nr. The sender passed is a
        /// plain object, which the double-click handler never reads.
        /// </summary>
        private void ultraGridArtikel_KeyDown(object sender, KeyEventArgs e) {
            if (e.KeyCode == Keys.Enter && ultraGridArtikel.ActiveRow != null) {
                DoubleClickRowEventArgs AndereReihe = new DoubleClickRowEventArgs(ultraGridArtikel.ActiveRow, RowArea.Cell);
                ultraGridArtikel_DoubleClickRow(new object(), AndereReihe);
            }

            // Index -1 marks the filter row. Pressing Down there jumps to VisibleRows[1], the row
            // after the filter row, and e.Handled stops the grid from moving a second time. The
            // check for more than one visible row ensures that entry exists.
            if (e.KeyCode == Keys.Down && ultraGridArtikel.ActiveRow != null && ultraGridArtikel.ActiveRow.Index == -1 && ultraGridArtikel.Rows.VisibleRowCount > 1) {	 //Filterzeile und DropDown
                ultraGridArtikel.DisplayLayout.RowScrollRegions[0].VisibleRows[1].Row.Activate();
                e.Handled = true;
            }
        }

        /// <summary>
        /// Appends the row's Nr to tbArtikel as a comma-separated list. No comma is added when the
        /// text already ends with "," or "-", so a range typed as "100-" gets completed. Examples:
        /// "100" plus Nr 205 gives "100,205", "100-" gives "100-205", and an empty field gives
        /// "205".
        /// </summary>
        private void ultraGridArtikel_DoubleClickRow(object sender, DoubleClickRowEventArgs e) {

            // Trimming first keeps a trailing space from hiding an ending comma or dash.
            tbArtikel.Text = tbArtikel.Text.Trim();

            if (tbArtikel.Text != string.Empty && !tbArtikel.Text.Trim().EndsWith(",") && !tbArtikel.Text.Trim().EndsWith("-")) tbArtikel.Text += ",";
            tbArtikel.Text += e.Row.Cells["Nr"].Value;
        }

        /// <summary>
        /// A click on a cell button picks the row in the same way as a double click.
        /// </summary>
        private void ultraGridArtikel_ClickCellButton(object sender, CellEventArgs e) {
            ultraGridArtikel_DoubleClickRow(ultraGridArtikel, new DoubleClickRowEventArgs(e.Cell.Row, RowArea.Cell));
        }

        /// <summary>
        /// Enters edit mode in the Bezeichnung cell of the filter row, so typing right after
        /// opening filters by article text. This needs the grid to be filled already, because that
        /// cell exists only once the columns are bound.
        /// </summary>
        private void upccArtikel_Opened(object sender, EventArgs e) {
            ultraGridArtikel.Focus();
            ultraGridArtikel.ActiveCell = ultraGridArtikel.Rows.FilterRow.Cells["Bezeichnung"];
            ultraGridArtikel.PerformAction(UltraGridAction.EnterEditMode, false, false);
        }

        /// <summary>
        /// Reloads all articles from the tables prefixed with help.DB_NameEX_AR. Preis_1 comes from
        /// price level 1 with arprfilnr 0, and WG from arxzeilennr 1. If no matching row exists,
        /// either subquery yields NULL. areinkauf is cast to BIT so that EK_Artikel binds as a
        /// boolean column.
        /// </summary>
        private void ultraGridArtikel_refresh() {
            try {
                sSQL = "SELECT arnr AS Nr, RTRIM(arbez) AS Bezeichnung, (SELECT arprpreis FROM " + help.DB_NameEX_AR + "kaarprsql WHERE arprnr = arnr AND arprpreisebene = 1 AND arprfilnr = 0) AS Preis_1, " +
                "(SELECT arxwgnr FROM " + help.DB_NameEX_AR + "kaarxsql WHERE arxnr = arnr AND arxzeilennr = 1) AS WG, CAST(areinkauf AS BIT) AS EK_Artikel FROM " + help.DB_NameEX_AR + "kaarsql ORDER BY arnr";

                // cmd is a field rather than a local, so any parameters still attached are cleared
                // before it runs this query.
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // Clearing first keeps Fill from adding the same rows again on every refresh.
                tblArtikel.Clear();
                _da.Fill(tblArtikel);
                ultraGridArtikel.DataSource = tblArtikel;
                // Drops any sort chosen by header click and marks Nr as ascending, matching the
                // query's ORDER BY arnr.
                ultraGridArtikel.DisplayLayout.Bands[0].ResetSortedColumns();   // alle Sortierungen löschen
                ultraGridArtikel.DisplayLayout.Bands[0].Columns[0].SortIndicator = SortIndicator.Ascending;    //beim Column Nr hinzufügen

            }
            catch (PsqlException ex) {
                // Pervasive errors go to the PSQL message box of the log helper, tagged with the
                // Artikel table. Any other exception goes to the general one. Neither handler
                // rethrows, so the caller continues after the message box.
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Artikel, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex) {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Artikel, ex, MessageBoxButtons.OK);
            }
        }
        #endregion

        #region Controls - UltraGrid-Popup für Tischgruppen
        /// <summary>
        /// Sets up the table-group popup in the same way as the article popup, but only the layout
        /// and double-click handlers are attached. No key handler and no Opened handler are wired
        /// for this grid.
        /// </summary>
        private void ultraGridTischGr_Initialize() {

            ultraGridTischGr = new UltraGrid();
            this.Controls.Add(ultraGridTischGr);

            ultraGridTischGr.InitializeLayout += new InitializeLayoutEventHandler(ultraGridTischGr_InitializeLayout);
            ultraGridTischGr.DoubleClickRow += new DoubleClickRowEventHandler(ultraGridTischGr_DoubleClickRow);

            upccTischGr.PopupControl = ultraGridTischGr;

            uDropDownBtnTischGr.PopupItemProvider = upccTischGr;
        }
        #endregion
    }
}
