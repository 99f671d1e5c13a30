/*
 * Builds the supplier, article and card popup grids, hangs them on their drop-down buttons, fills
 * them from the database and turns a user's picks into filter text or the card list. Each grid is
 * first created and wired by its _Initialize method, which the constructor calls after
 * InitializeComponent has made the popup containers. Its _refresh method later binds data through
 * the shared cmd, _da and sSQL. Double-clicks on the supplier and article grids append the row's
 * number to tbLief or tbArtikel. The card grid's check column is condensed by
 * uDropDownBtnKarten_ClosedUp into sListKarten, bAlleKarten, bKeineKarten and the button text.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Pervasive.Data.SqlClient;
using kalog;

namespace TELDANIA
{
    public partial class formTELDANIAstatistik : Form
    {
        #region Enums
        /// <summary>Reihenfolge der Einträge in uceUmbuInternKomp.</summary>
        private enum LagerUmbuInternKomprimierung { Artikel = 0, Warengruppe = 1, Warenhauptgruppe = 2 }

        /// <summary>Stellen der Liste aus help.KlEinheitenUmrechnenInGebGanzeOffeneEinhAnteile.</summary>
        private enum GebGanzeOffeneEinhAnteilIndex { GebindeGanze = 0, Einheiten = 3, EinheitenInklAngebrochen = 4 }
        #endregion

        #region Ausgabe
        private void btnAusgabe_Click(object sender, EventArgs e)
        {
            // The splash is shown before the output runs, and Ausgabe_Status_Reset afterwards
            // closes it and clears lblAusgabe. control_KeyDown also enters here when Enter is
            // pressed.
            ShowSplashScreen2();
            Ausgabe();
            Ausgabe_Status_Reset();
        }
        #endregion

        #region Lieferant Popup
        private void upccLief_Opened(object sender, EventArgs e)
        {
            ultraGridLief.Focus();
            // The Name cell of the filter row is activated and put into edit mode, so typing at
            // once filters by name, using the Contains operator set in
            // ultraGridLief_InitializeLayout.
            ultraGridLief.ActiveCell = ultraGridLief.Rows.FilterRow.Cells["Name"];
            ultraGridLief.PerformAction(UltraGridAction.EnterEditMode, false, false);
        }

        private void ultraGridLief_refresh()
        {
            try
            {
                // The aliases Nr and Name are the column keys that the layout handler and the
                // double-click handler index, so renaming them breaks both.
                sSQL = "SELECT lisqlnr AS Nr, RTRIM(lisqlname) AS Name, RTRIM(lisqlort) AS Ort FROM " + formTELDANIA.help.DB_NameEX_LI + "kalisql ORDER BY lisqlnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // The table is emptied before Fill, because filling a table that already has rows
                // would add to them rather than replace them.
                tblLief.Clear();
                _da.Fill(tblLief);
                ultraGridLief.DataSource = tblLief;
                // The sort is cleared and only the indicator on Nr is set, matching the ORDER BY,
                // so a reload drops any header sort the user chose.
                ultraGridLief.DisplayLayout.Bands[0].ResetSortedColumns();
                ultraGridLief.DisplayLayout.Bands[0].Columns["Nr"].SortIndicator = SortIndicator.Ascending;
            }
            catch (PsqlException ex)
            {
                formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Lieferanten, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Lieferanten, ex, MessageBoxButtons.OK);
            }
        }
        #endregion

        #region Artikel Popup
        private void ultraGridArtikel_Initialize()
        {
            // The grid is added to the form's Controls and then given to upccArtikel as its popup.
            // Unlike the supplier grid, it has no Opened handler, so focus does not jump to its
            // filter row.
            ultraGridArtikel = new UltraGrid();
            this.Controls.Add(ultraGridArtikel);
            ultraGridArtikel.InitializeLayout += new InitializeLayoutEventHandler(ultraGridArtikel_InitializeLayout);
            ultraGridArtikel.DoubleClickRow += new DoubleClickRowEventHandler(ultraGridArtikel_DoubleClickRow);

            upccArtikel.PopupControl = ultraGridArtikel;
            uDropDownBtnArtikel.PopupItemProvider = upccArtikel;
        }

        private void ultraGridArtikel_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            ultraGridArtikel.Size = new Size(550, 500);
            ultraGridArtikel.Font = new Font("Microsoft Sans Serif", 10f);
            e.Layout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            e.Layout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
            e.Layout.Override.ActiveRowAppearance.BackColor = Color.FromArgb(251, 230, 148);
            e.Layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            e.Layout.Override.AllowUpdate = DefaultableBoolean.False;
            e.Layout.Override.CellClickAction = CellClickAction.RowSelect;
            e.Layout.Override.FilterUIType = FilterUIType.FilterRow;
            e.Layout.Override.SelectTypeRow = SelectType.None;
            // The Nr and Bezeichnung keys must match the aliases in ultraGridArtikel_refresh.
            e.Layout.Bands[0].Columns["Nr"].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.GreaterThanOrEqualTo;
            e.Layout.Bands[0].Columns["Nr"].Width = 70;
            e.Layout.Bands[0].Columns["Nr"].CellAppearance.TextHAlign = HAlign.Right;
            e.Layout.Bands[0].Columns["Bezeichnung"].FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains;
        }

        /// <summary>
        /// Hängt die Artikelnummer an die Eingabe an, wie bei den Lieferanten: "5-" und Artikel 9
        /// ergibt "5-9", "5" ergibt "5,9".
        /// </summary>
        private void ultraGridArtikel_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            tbArtikel.Text = tbArtikel.Text.Trim();
            if (tbArtikel.Text != string.Empty && !tbArtikel.Text.EndsWith(",") && !tbArtikel.Text.EndsWith("-"))
                tbArtikel.Text += ",";
            tbArtikel.Text += e.Row.Cells["Nr"].Value;
        }

        private void ultraGridArtikel_refresh()
        {
            try
            {
                // Nur Einkaufsartikel kommen im Wareneingang vor.
                sSQL = "SELECT arnr AS Nr, RTRIM(arbez) AS Bezeichnung FROM " + formTELDANIA.help.DB_NameEX_AR + "kaarsql WHERE areinkauf = 1 ORDER BY arnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // Like tblLief, the table is emptied first so a refresh does not stack rows.
                tblArtikel.Clear();
                _da.Fill(tblArtikel);
                ultraGridArtikel.DataSource = tblArtikel;
            }
            catch (PsqlException ex)
            {
                formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Artikel, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Artikel, ex, MessageBoxButtons.OK);
            }
        }
        #endregion

        #region Karten Popup
        private void ultraGridKarten_Initialize()
        {
            ultraGridKarten = new UltraGrid();
            this.Controls.Add(ultraGridKarten);
            ultraGridKarten.InitializeLayout += new InitializeLayoutEventHandler(ultraGridKarten_InitializeLayout);

            upccKarten.PopupControl = ultraGridKarten;
            uDropDownBtnKarten.PopupItemProvider = upccKarten;
        }

        private void ultraGridKarten_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            ultraGridKarten.Size = new Size(450, 400);
            ultraGridKarten.Font = new Font("Microsoft Sans Serif", 10f);
            e.Layout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            e.Layout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
            // Unlike the other popups, this grid leaves CellClickAction at its default, so the
            // Auswahl checkbox can be edited.
            e.Layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            // Nur die Auswahl ist änderbar.
            foreach (UltraGridColumn col in e.Layout.Bands[0].Columns)
                col.CellActivation = col.Key == "Auswahl" ? Activation.AllowEdit : Activation.NoEdit;
        }

        /// <summary>
        /// Kartenbereiche aus kakakusql, zu Beginn alle ausgewählt.
        /// </summary>
        private void ultraGridKarten_refresh()
        {
            try
            {
                // CAST(1 AS BIT) gives every card range a boolean Auswahl column that starts as
                // true.
                sSQL = "SELECT CAST(1 AS BIT) AS Auswahl, RTRIM(kakukurz) AS Karte, RTRIM(kakukurzbez) AS Bereich, RTRIM(kakubez) AS Bezeichnung FROM " + formTELDANIA.help.DB_NameEX_AR + "kakakusql ORDER BY kakukurz, kakuindex";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // Reset drops the previous Karten table and its schema, so Fill builds it again
                // under the same name.
                _dsKarten.Reset();
                _da.Fill(_dsKarten, "Karten");
                ultraGridKarten.DataSource = _dsKarten.Tables["Karten"];
            }
            catch (PsqlException ex)
            {
                formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Karten, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Karten, ex, MessageBoxButtons.OK);
            }
        }

        private void ucbKarten_CheckedChanged(object sender, EventArgs e)
        {
            foreach (UltraGridRow ugr in ultraGridKarten.Rows)
                ugr.Cells["Auswahl"].Value = ucbKarten.Checked;
            // ClosedUp is called directly because toggling the checkbox closes no popup, and the
            // list and button text would otherwise keep the old state.
            uDropDownBtnKarten_ClosedUp(uDropDownBtnKarten, new EventArgs());
        }

        /// <summary>
        /// Jede ausgewählte Zeile wird zu "Karte" (4 Zeichen) + "Bereich"; Ausgabe filtert nach dem
        /// Bereich. Sind alle ausgewählt, bleibt die Liste leer und es wird nicht eingegrenzt.
        /// </summary>
        private void uDropDownBtnKarten_ClosedUp(object sender, EventArgs e)
        {
            // Both flags start true and each row clears one of them. If the grid has no rows, both
            // stay true and the all branch below wins, giving "Karten: Alle".
            sListKarten.Clear();
            bAlleKarten = true;
            bKeineKarten = true;
            foreach (UltraGridRow ugr in ultraGridKarten.Rows)
            {
                if (Convert.ToBoolean(ugr.Cells["Auswahl"].Value))
                {
                    // Karte is padded to 4 characters so that Substring(4) below strips it again.
                    // For example, Karte "AB" with Bereich "X" is stored as "AB  X", and the
                    // button shows "X".
                    sListKarten.Add(ugr.Cells["Karte"].Value.ToString().PadRight(4) + ugr.Cells["Bereich"].Value);
                    bKeineKarten = false;
                }
                else
                    bAlleKarten = false;
            }

            if (bAlleKarten)
            {
                // When every row is checked, the list is emptied and bKeineKarten is forced false.
                // This leaves the empty list meaning no restriction, as opposed to no cards.
                sListKarten.Clear();
                bKeineKarten = false;
                uDropDownBtnKarten.Text = "Karten: Alle";
            }
            else if (bKeineKarten)
                uDropDownBtnKarten.Text = "Karten: Keine";
            else
                uDropDownBtnKarten.Text = "Karten: " + string.Join(", ", sListKarten.ConvertAll(s => s.Substring(4)).ToArray());
            // The tooltip repeats the button text, as uDropDownBtnLager_ClosedUp does for stores.
            tooltipKarten.SetToolTip(uDropDownBtnKarten, uDropDownBtnKarten.Text);
        }
        #endregion
    }
}
