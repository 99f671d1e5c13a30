/*
 * Fills the selection controls of the profile details form from database queries: a card combo, a
 * storage combo, three checkable popup lists (protocol types, inventory list types, workstations)
 * and a room combo. Every query goes through the shared command cmd, the string sSQL and the
 * reader _dr, so each reader is closed before the next ExecuteReader. The three popup lists share
 * ulv_ItemActivating and ulv_Leave, which keep the counter iULVcount. In each list, item 0 is a
 * bold "Alle / keine" entry whose check state is copied to all other items. When a dropdown
 * closes, its button text summarizes the checked keys.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinListView;
using Pervasive.Data.SqlClient;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace KABDSQL
{
    /// <summary>
    /// <b><u>Klasse:</b></u> <c>formKABDSQLdetails</c>
    /// <br>Beschreibung: In dieser Klasse werden die Details für ein BDE-Profil ausgefüllt.</br>
    /// </summary>
    public partial class formKABDSQLdetails : Form
    {
        /// <summary>
        /// Auswahllisten füllen
        /// </summary>
        private void Auswahllisten_fuellen()
        {
            //Liste mit verfügbaren Karten
            uceKarte.ValueList.DisplayStyle = ValueListDisplayStyle.DisplayTextAndDataValue;
            // An empty value with empty text is added first, so SelectedIndex = 0 below selects a
            // blank card.
            uceKarte.Items.Add(string.Empty, string.Empty);

            try
            {
                // Only cards with kalagerkarte = 0 are listed, and RTRIM strips trailing padding.
                // For example, kakurz "A1" and kabez "Bar" become value "A1" with text "A1 | Bar".
                sSQL = "SELECT RTRIM(kakurz), RTRIM(kabez) FROM " + formKABDSQL.help.DB_NameEX_AR + "kakasql WHERE kalagerkarte = 0 ORDER BY kakurz";
                cmd.CommandText = sSQL;
                // cmd is shared, so parameters left over from an earlier use are cleared before
                // each query.
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    uceKarte.Items.Add(_dr.GetString(0), _dr.GetString(0) + " | " + _dr.GetString(1));
                _dr.Close();
                uceKarte.SelectedIndex = 0;
            }
            catch (PsqlException e)
            {
                // The error is shown, and the method goes on to fill the remaining lists.
                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }

            uComboEditorLager.ValueList.DisplayStyle = ValueListDisplayStyle.DisplayTextAndDataValue;
            uceSchank.ValueList.DisplayStyle = ValueListDisplayStyle.DisplayTextAndDataValue;

            // Storage number 0 is added by hand rather than read from kalasql, and Value = 0
            // preselects it.
            uComboEditorLager.Items.Add(0, "0 - Hauptlager");
            uComboEditorLager.Value = 0;

            try
            {
                sSQL = "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + formKABDSQL.help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    uComboEditorLager.Items.Add(_dr.GetValue(0), _dr.GetValue(0).ToString() + " - " + _dr.GetValue(1).ToString());
                _dr.Close();
            }
            catch (PsqlException e)
            {
                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }

            //Unbound-Listen mit den Protokoll- und Inventurlistenarten bestücken
            if (ulvProtokoll == null)
            {
                // The popup list is created and wired only once. On later calls it is just
                // cleared, so its event handlers are never attached twice.
                ulvProtokoll = new UltraListView();
                ulvProtokoll.View = UltraListViewStyle.List;
                ulvProtokoll.ViewSettingsList.MultiColumn = false;
                ulvProtokoll.ViewSettingsList.CheckBoxStyle = CheckBoxStyle.CheckBox;
                ulvProtokoll.ViewSettingsList.ImageSize = Size.Empty;
                ulvProtokoll.Width = uDropDownBtnProtokoll.Width;
                ulvProtokoll.Appearance.ForeColor = uDropDownBtnProtokoll.Appearance.ForeColor;
                ulvProtokoll.ItemActivating += ulv_ItemActivating;
                ulvProtokoll.Leave += ulv_Leave;
                ulvProtokoll.ItemCheckStateChanged += ulvProtokoll_ItemCheckStateChanged;
            }
            else
                ulvProtokoll.Items.Clear();

            // The height starts at 20 for the header item and grows by 20 per loaded row; four
            // rows give 100.
            ulvProtokoll.Height = 20;

            // The header has a null key. The summary loops start at index 1, so its key is never
            // collected.
            ulvProtokoll.Items.Add(null, "Alle / keine");
            ulvProtokoll.Items[0].Appearance.FontData.Bold = DefaultableBoolean.True;

            if (ulvInvListe == null)
            {
                ulvInvListe = new UltraListView();
                ulvInvListe.View = UltraListViewStyle.List;
                ulvInvListe.ViewSettingsList.MultiColumn = false;
                ulvInvListe.ViewSettingsList.CheckBoxStyle = CheckBoxStyle.CheckBox;
                ulvInvListe.ViewSettingsList.ImageSize = Size.Empty;
                ulvInvListe.Width = uDropDownBtnInvListe.Width;
                ulvInvListe.Appearance.ForeColor = uDropDownBtnInvListe.Appearance.ForeColor;
                ulvInvListe.ItemActivating += ulv_ItemActivating;
                ulvInvListe.Leave += ulv_Leave;
                ulvInvListe.ItemCheckStateChanged += ulvInvListe_ItemCheckStateChanged;
            }
            else
                ulvInvListe.Items.Clear();

            ulvInvListe.Height = 20;

            ulvInvListe.Items.Add(null, "Alle / keine");
            ulvInvListe.Items[0].Appearance.FontData.Bold = DefaultableBoolean.True;

            try
            {
                // The flag chooses the source table: zenlaviofilter, or kafaesql entries with
                // faeart = 1. Both queries return key and name in the same column order.
                if (_form.bAuswertungenNeu)
                    sSQL = "SELECT filterid, filtername FROM zenlaviofilter ORDER BY filterid";
                else
                    sSQL = "SELECT faenr, RTRIM(faebez) FROM kafaesql WHERE faeart = 1 ORDER BY faenr";

                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    ulvProtokoll.Items.Add(_dr.GetString(0), _dr.GetString(0) + " | " + _dr.GetString(1));
                    ulvProtokoll.Height += 20;
                }
                _dr.Close();

                // The flag chooses the source table in the same way: kaweivsqlfilter, or kafaesql
                // entries with faeart = 2.
                if (_form.bLagerNeu)
                    sSQL = "SELECT filterid, filtername FROM kaweivsqlfilter ORDER BY filterid";
                else
                    sSQL = "SELECT faenr, RTRIM(faebez) FROM kafaesql WHERE faeart = 2 ORDER BY faenr";

                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    ulvInvListe.Items.Add(_dr.GetString(0), _dr.GetString(0) + " | " + _dr.GetString(1));
                    ulvInvListe.Height += 20;
                }
                _dr.Close();

                // The popup controls and button providers are attached only after both lists have
                // loaded. If either query throws, neither dropdown button gets its popup.
                ulvProtokoll.Items[0].CheckState = CheckState.Unchecked;
                ulvInvListe.Items[0].CheckState = CheckState.Unchecked;
                upccProtokoll.PopupControl = ulvProtokoll;
                upccInvListe.PopupControl = ulvInvListe;
                uDropDownBtnProtokoll.PopupItemProvider = upccProtokoll;
                uDropDownBtnInvListe.PopupItemProvider = upccInvListe;
            }
            catch (PsqlException e)
            {
                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }

            // The workstation list follows the same create-once, clear-on-reuse pattern as the two
            // lists above.
            if (ulvWS == null)
            {
                ulvWS = new UltraListView();
                ulvWS.View = UltraListViewStyle.List;
                ulvWS.ViewSettingsList.MultiColumn = false;
                ulvWS.ViewSettingsList.CheckBoxStyle = CheckBoxStyle.CheckBox;
                ulvWS.ViewSettingsList.ImageSize = Size.Empty;
                ulvWS.Width = uDropDownBtnWS.Width;
                ulvWS.Appearance.ForeColor = uDropDownBtnWS.Appearance.ForeColor;
                ulvWS.ItemActivating += ulv_ItemActivating;
                ulvWS.Leave += ulv_Leave;
                ulvWS.ItemCheckStateChanged += ulvWS_ItemCheckStateChanged;
            }
            else
                ulvWS.Items.Clear();

            ulvWS.Height = 20;

            ulvWS.Items.Add(null, "Alle / keine");
            ulvWS.Items[0].Appearance.FontData.Bold = DefaultableBoolean.True;

            try
            {
                sSQL = "SELECT fapwsnr, RTRIM(fapbez) FROM kafapsql ORDER by fapwsnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // The workstation number is read with GetValue().ToString(), so a numeric 5
                    // becomes key "5" and text "5 | name".
                    ulvWS.Items.Add(_dr.GetValue(0).ToString(), _dr.GetValue(0).ToString() + " | " + _dr.GetString(1));
                    ulvWS.Height += 20;
                }
                _dr.Close();
                ulvWS.Items[0].CheckState = CheckState.Unchecked;
                upccWS.PopupControl = ulvWS;
                uDropDownBtnWS.PopupItemProvider = upccWS;
            }
            catch (PsqlException e)
            {
                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.BDESQL, e, MessageBoxButtons.OK);
            }

            //Liste mit verfügbaren Räumen
            uceRaeume.ValueList.DisplayStyle = ValueListDisplayStyle.DisplayTextAndDataValue;
            // Value 0 with empty text is the blank choice selected at the end of the method.
            uceRaeume.Items.Add(0, string.Empty);

            // This query has no try/catch, so a database error here propagates to the caller of
            // Auswahllisten_fuellen.
            sSQL = "SELECT raumnummer, raumbezeichnung FROM katpsqlraum ORDER BY raumnummer";
            cmd.CommandText = sSQL;
            cmd.Parameters.Clear();
            _dr = cmd.ExecuteReader();

            while (_dr.Read())
                uceRaeume.Items.Add(_dr.GetInt32(0), _dr.GetInt32(0).ToString() + " | " + _dr.GetString(1).Replace("\r\n", string.Empty));

            _dr.Close();

            uceRaeume.SelectedIndex = 0;
        }

        /// <summary>
        /// This handler is shared by all three popup lists. While iULVcount is 0, the activation
        /// toggles nothing and only raises the counter to 1. Each later activation flips the item
        /// between checked and unchecked. e.Cancel = true suppresses the list's own activation
        /// handling every time.
        /// </summary>
        private void ulv_ItemActivating(object sender, ItemActivatingEventArgs e)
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
        /// Resetting the counter means the first activation after the list is entered again once
        /// more toggles nothing.
        /// </summary>
        private void ulv_Leave(object sender, EventArgs e)
        {
            iULVcount = 0;
        }

        private void ulvProtokoll_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e)
        {
            int i;

            // Only a change of the header item spreads: every item from index 1 on gets the
            // header's state. Changing a single item leaves the header as it is.
            if (e.Item.Index == 0)
                for (i = 1; i < ulvProtokoll.Items.Count; i++)
                    ulvProtokoll.Items[i].CheckState = ulvProtokoll.Items[0].CheckState;
        }

        /// <summary>
        /// This turns the checked items into the button text. With keys "1", "2" and "3", checking
        /// 1 and 3 gives "1, 3, " and then "1, 3". All checked gives "Alle", none gives "Keine". If
        /// only the header exists, the loop never runs and the text is "Keine".
        /// </summary>
        private void uDropDownBtnProtokoll_ClosedUp(object sender, EventArgs e)
        {
            string sKeys = string.Empty;
            bool bAlle = true;
            bool bKeine = true;

            for (int i = 1; i < ulvProtokoll.Items.Count; i++)
                if (ulvProtokoll.Items[i].CheckState == CheckState.Checked)
                {
                    sKeys += ulvProtokoll.Items[i].Key + ", ";
                    bKeine = false;
                }
                else
                    bAlle = false;

            if (bKeine)
                uDropDownBtnProtokoll.Text = "Keine";
            else if (bAlle)
                uDropDownBtnProtokoll.Text = "Alle";
            else
            {
                // This strips the trailing ", ". At least one key was appended whenever bKeine is
                // false, so the length is at least 2.
                sKeys = sKeys.Remove(sKeys.Length - 2);
                uDropDownBtnProtokoll.Text = sKeys;
            }
        }

        /// <summary>
        /// Works like the protocol handler: a change of the header is copied to every inventory
        /// list item.
        /// </summary>
        private void ulvInvListe_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e)
        {
            int i;
            if (e.Item.Index == 0)
                for (i = 1; i < ulvInvListe.Items.Count; i++)
                    ulvInvListe.Items[i].CheckState = ulvInvListe.Items[0].CheckState;
        }

        /// <summary>
        /// Builds the inventory button text the same way: "Keine", "Alle", or the checked keys
        /// joined by ", ".
        /// </summary>
        private void uDropDownBtnInvListe_ClosedUp(object sender, EventArgs e)
        {
            string sKeys = string.Empty;
            bool bAlle = true;
            bool bKeine = true;

            for (int i = 1; i < ulvInvListe.Items.Count; i++)
                if (ulvInvListe.Items[i].CheckState == CheckState.Checked)
                {
                    sKeys += ulvInvListe.Items[i].Key + ", ";
                    bKeine = false;
                }
                else
                    bAlle = false;

            if (bKeine)
                uDropDownBtnInvListe.Text = "Keine";
            else if (bAlle)
                uDropDownBtnInvListe.Text = "Alle";
            else
            {
                // Drops the final ", " left by the loop.
                sKeys = sKeys.Remove(sKeys.Length - 2);
                uDropDownBtnInvListe.Text = sKeys;
            }
        }

        /// <summary>
        /// A change of the header is copied to every workstation item from index 1 on.
        /// </summary>
        private void ulvWS_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e)
        {
            int i;
            if (e.Item.Index == 0)
                for (i = 1; i < ulvWS.Items.Count; i++)
                    ulvWS.Items[i].CheckState = ulvWS.Items[0].CheckState;
        }

        /// <summary>
        /// Summarizes the checked workstation numbers on the button, for example "2, 5", or "Alle"
        /// or "Keine".
        /// </summary>
        private void uDropDownBtnWS_ClosedUp(object sender, EventArgs e)
        {
            string sKeys = string.Empty;
            bool bAlle = true;
            bool bKeine = true;

            for (int i = 1; i < ulvWS.Items.Count; i++)
                if (ulvWS.Items[i].CheckState == CheckState.Checked)
                {
                    sKeys += ulvWS.Items[i].Key + ", ";
                    bKeine = false;
                }
                else
                    bAlle = false;

            if (bKeine)
                uDropDownBtnWS.Text = "Keine";
            else if (bAlle)
                uDropDownBtnWS.Text = "Alle";
            else
            {
                // Drops the final ", " left by the loop.
                sKeys = sKeys.Remove(sKeys.Length - 2);
                uDropDownBtnWS.Text = sKeys;
            }
        }
    }
}
