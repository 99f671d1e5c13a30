/*
 * Implements the table-and-label edit mode of the table plan: the menu buttons set
 * TischMenuStatus, and that state decides what the other handlers do. TischAnlegen and
 * LabelAnlegen insert a database row only in the matching create state, but always build the
 * control and wire its mouse events. btnTischBearbOK_Click checks the edit dialog's fields, then
 * writes them through TischEinstellungenUebernehmen or LabelEinstellungenUebernehmen. If any
 * take-over checkbox is ticked, the state switches to EinstellungenUebernehmen, and those methods
 * then write only the ticked groups. All handlers share the form's cmd, sSQL, ctrlAktuell and
 * RaumAktuell fields, and most stamp dtInput with the current time.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using System.Windows;
using Infragistics.Win.UltraWinEditors;
using System.Resources;

namespace Tischplan
{
    public partial class formTischplan : Form  
    {
        #region xtbTischBearbNr_KeyDown
        /// <summary>
        /// Pressing Enter in the table number box acts like the OK button, but only while the edit
        /// group box is shown.
        /// </summary>
        private void xtbTischBearbNr_KeyDown(object sender, KeyEventArgs e)
        {
            if (uGroupBoxTischBearb.Visible == true)
            {
                if (e.KeyCode == Keys.Return)//return
                {
                    btnTischBearbOK_Click(btnTischBearbOK, new EventArgs());
                }
            }
        }
        #endregion

        #region btnTischLabelAnlegen_Click
        /// <summary>
        /// Shared by the create-table and create-label buttons. Without any room there is nowhere
        /// to place a control, so it stops with a message.
        /// </summary>
        private void btnTischLabelAnlegen_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (ListRaeume.Count == 0)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, "Sie müssen zuerst einen Raum anlegen", MessageBoxButtons.OK);
                return;
            }
            else
            {
                //Raster ein-/ausblenden nur, wenn nicht Taste gedrückt wurde
                if (bVerschieben == false)
                    VerschiebenRasterShowHide(true);
                // The sender picks the state: btnTischAnlegen gives TischAnlegen, and any other
                // sender gives LabelAnlegen. TischAnlegen and LabelAnlegen test this state before
                // they insert rows.
                TischMenuStatus = (sender == btnTischAnlegen) ? enumTischMenuStatus.TischAnlegen : enumTischMenuStatus.LabelAnlegen;
                ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);
                lblTischBearbeitenInfo.Visible = false;
                // For a new label the text box gets the focus, because the label text comes from
                // it.
                if (sender == btnLabelAnlegen)
                {
                    tbLabelAnlegenText.Focus();
                }
                // Graphics stay hidden while controls are created or edited, and
                // btnTischLabelLoeschen_Click and btnTischMenuBeenden_Click show them again.
                foreach (var grafik in ListGrafik)
                {
                    grafik.Visible = false;
                }
            }
        }
        #endregion

        #region btnTischLabelBearbeiten_Click
        /// <summary>
        /// Enters the edit state. The info label is shown and the take-over prompt hidden, since no
        /// settings are pending for take-over yet.
        /// </summary>
        private void btnTischLabelBearbeiten_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (bVerschieben == false)
                VerschiebenRasterShowHide(true);
            TischMenuStatus = enumTischMenuStatus.TischLabelBearbeiten;
            lblTischBearbeitenInfo.Visible = true;
            lblTischBearbeitenUebern.Visible = false;
            ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);
            foreach (var grafik in ListGrafik)
            {
                grafik.Visible = false;
            }
        }
        #endregion

        #region cbTischBearbUebernAlleKeine_CheckedChanged
        /// <summary>
        /// The all/none box sets all four take-over boxes to its own state.
        /// </summary>
        private void cbTischBearbUebernAlleKeine_CheckedChanged(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            TischBearbUebernAlleCheckenUnchecken(((CheckBox)sender).Checked);
        }
        #endregion

        #region cbTischBearbZusatz_CheckedChanged
        /// <summary>
        /// An additional element always has table number 0, so the field is set to "0" and locked.
        /// btnTischBearbOK_Click accepts 0 only while this box is ticked. Unticking only unlocks
        /// the field and leaves the 0 in it, so OK rejects the number until it is changed.
        /// </summary>
        private void cbTischBearbZusatz_CheckedChanged(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (((CheckBox)sender).Checked)
            {
                xtbTischBearbNr.Text = "0";
                xtbTischBearbNr.Enabled = false;
            }
            else
            {
                xtbTischBearbNr.Enabled = true;
            }
        }
        #endregion

        #region TischBearbUebernAlleCheckenUnchecken
        /// <summary>
        /// Each assignment copies the previous box's state, so all five boxes end up equal to
        /// Checken. Setting the all/none box can raise its CheckedChanged again, but the value is
        /// then the same, so the chain stops there.
        /// </summary>
        private void TischBearbUebernAlleCheckenUnchecken(Boolean Checken)
        {
            cbTischBearbUebernFontSizeBold.Checked = cbTischBearbUebernRundWinkel.Checked = Checken;
            cbTischBearbUebernColors.Checked = cbTischBearbUebernFontSizeBold.Checked;
            cbTischBearbUebernSize.Checked = cbTischBearbUebernColors.Checked;
            cbTischBearbUebernAlleKeine.Checked = cbTischBearbUebernSize.Checked;
        }
        #endregion

        #region TischEinstellungenUebernehmen
        /// <summary>
        /// Writes the dialog values to the table row and then to the control. In
        /// TischLabelInBearbeitung every column group is written; in EinstellungenUebernehmen only
        /// the groups whose take-over box is ticked. Any exception, including a parse error in a
        /// text field, shows a message and returns false.
        /// </summary>
        private Boolean TischEinstellungenUebernehmen(clsTischButton tisch)
        {
            try
            {
                // cmd is shared across the form, so parameters left over from an earlier command
                // are removed. This statement uses no placeholders.
                cmd.Parameters.Clear();
                sSQL = "UPDATE katpsqltipl SET ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung)
                    sSQL += "tischnummer = " + xtbTischBearbNr.Text + ", ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernSize.Checked))
                    sSQL += "sizew = " + (int)(int.Parse(xtbTischBearbBreite.Text) / dblWidthFaktor) + ", sizeh = " + (int)(int.Parse(xtbTischBearbHoehe.Text) / dblHeightFaktor) + ", ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernColors.Checked))
                    sSQL += "tischfarbe = " + ((Color)uColorPickerTischBack.Value).ToArgb() + ", tischfarbe2 = " + ((Color)uColorPickerTischBack.Value).ToArgb() + ", schriftfarbe = " + ((Color)uColorPickerTischFore.Value).ToArgb() + ", ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernFontSizeBold.Checked))
                    sSQL += "schriftgroesse = " + comboTischBearbFontSize.SelectedItem + ", ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernRundWinkel.Checked))
                    sSQL += "tischrund = " + Convert.ToInt16(cbTischBearbRund.Checked) + ", winkel = " + xtbTischBearbWinkel.Text + ", ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung)
                    sSQL += "zusatzelement = " + Convert.ToInt16(cbTischBearbZusatz.Checked) + ", ";
                // Every fragment ends in ", ", so the last two characters are cut. Example:
                // "UPDATE katpsqltipl SET tischnummer = 5, " becomes "... tischnummer = 5" before
                // the WHERE clause is added.
                sSQL = sSQL.Remove(sSQL.Length - 2);
                sSQL += " WHERE id = " + tisch.ID;

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The control is changed only after ExecuteNonQuery returns, so a failed update
                // leaves these values as they were.
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernSize.Checked))
                    tisch.SizeOrig = new Size(int.Parse(xtbTischBearbBreite.Text), int.Parse(xtbTischBearbHoehe.Text));
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernColors.Checked))
                {
                    tisch.ForecolorOrig = (Color)uColorPickerTischFore.Value;
                    tisch.BackcolorOrig = (Color)uColorPickerTischBack.Value;
                }
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernFontSizeBold.Checked))
                {
                    // The font is rebuilt only when the size differs, and the bold choice is
                    // applied only as part of that rebuild.
                    if (tisch.Font.Size != float.Parse(comboTischBearbFontSize.SelectedItem.ToString()))
                    {
                        tisch.Font = new Font(tisch.Font.FontFamily, float.Parse(comboTischBearbFontSize.SelectedItem.ToString()), (cbTischBearbFontBold.Checked == false) ? FontStyle.Regular : FontStyle.Bold);
                    }
                }
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernRundWinkel.Checked))
                {
                    if (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen)
                    {
                        tisch.Winkel = 0;
                        tisch.Rund = false;
                    }
                    // Angle and round flag come from the dialog in both states. The text was
                    // parsed in the same way for the SQL above, so a bad value has already thrown
                    // by this point.
                    tisch.Winkel = int.Parse(xtbTischBearbWinkel.Text);
                    tisch.Rund = cbTischBearbRund.Checked;
                }

                return true;
            }
            catch (PsqlException ex)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                return false;
            }
        }
        #endregion

        #region LabelEinstellungenUebernehmen
        /// <summary>
        /// Label counterpart of TischEinstellungenUebernehmen, with the same state rules. The text
        /// is written only in TischLabelInBearbeitung, and the color and bold flag follow their
        /// take-over boxes.
        /// </summary>
        private Boolean LabelEinstellungenUebernehmen(clsLabel label)
        {
            try
            {
                cmd.Parameters.Clear();
                sSQL = "UPDATE katpsqllabel SET ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung)
                {
                    // The label text goes in through a positional ? placeholder, and its parameter
                    // is added right after.
                    sSQL += "bezeichnung = ?, ";
                    cmd.Parameters.Add(new PsqlParameter("bezeichnung", tbLabelBearbText.Text));
                }
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernColors.Checked))
                    sSQL += "labelfarbe = " + ((Color)uColorPickerTischFore.Value).ToArgb() + ", ";
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernFontSizeBold.Checked))
                    sSQL += "labelfett = " + Convert.ToInt32(cbTischBearbFontBold.Checked) + ", ";
                // Cuts the trailing ", " left by the last appended column, as in the table update.
                sSQL = sSQL.Remove(sSQL.Length - 2);
                sSQL += " WHERE id = " + label.ID;

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung)
                    label.Text = tbLabelBearbText.Text;
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernColors.Checked))
                    label.ForeColor = (Color)uColorPickerTischFore.Value;
                if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung || (TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen && cbTischBearbUebernFontSizeBold.Checked))
                {
                    // The font is replaced only when the bold state changes. The new font keeps
                    // its original name and its size.
                    if (label.Font.Bold != cbTischBearbFontBold.Checked)
                        label.Font = new Font(label.Font.OriginalFontName, label.Font.Size, (cbTischBearbFontBold.Checked == false) ? FontStyle.Regular : FontStyle.Bold);
                }

                return true;
            }
            catch (PsqlException ex)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                return false;
            }
        }
        #endregion

        #region btnTischBearbOK_Click
        /// <summary>
        /// For a table, each check focuses the field that failed and returns, leaving the dialog
        /// open. Labels skip straight to the font color check.
        /// </summary>
        private void btnTischBearbOK_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (ctrlAktuell is clsTischButton)
            {
                long lTischNr;
                // A number must parse as long, and 0 is allowed only for an additional element.
                // Example: "0" with the box unticked fails, while "0" with it ticked passes.
                if (!long.TryParse(xtbTischBearbNr.Text, out lTischNr) || (lTischNr == 0 && cbTischBearbZusatz.Checked == false))
                {
                    xtbTischBearbNr.Focus();
                    return;
                }
                if (uColorPickerTischBack.Value == null)
                {
                    uColorPickerTischBack.Focus();
                    return;
                }
                int iWinkel;
                // The angle must be an integer from -180 to 180 inclusive, so 200 or "abc" is
                // rejected.
                if (!int.TryParse(xtbTischBearbWinkel.Text, out iWinkel) || iWinkel < -180 || iWinkel > 180)
                {
                    xtbTischBearbWinkel.Focus();
                    return;
                }
                // A round table must have angle 0. Example: round ticked with angle 15 gives the
                // message.
                if (Convert.ToInt32(xtbTischBearbWinkel.Text) != 0 && cbTischBearbRund.Checked == true)
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, "Es kann nicht gleichzeitig die Option 'Rund' und 'Winkel' gewählt werden", MessageBoxButtons.OK);
                    return;
                }
                if (cbTischBearbZusatz.Checked == false)
                {
                    foreach (clsTischButton tisch in ListTische)
                    {
                        // Only tables in rooms of kind Raum are compared, and the control being
                        // edited is excluded. This lets an unchanged number be saved again.
                        if (tisch.Raum.Raumart == clsRaum.RaumArt.Raum && tisch.TischNr == double.Parse(xtbTischBearbNr.Text) && ctrlAktuell != tisch)
                        {
                            help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, "TischNr existiert bereits!", MessageBoxButtons.OK);
                            xtbTischBearbNr.Focus();
                            return;
                        }
                    }
                }
            }
            if (uColorPickerTischFore.Value == null)
            {
                uColorPickerTischFore.Focus();
                return;
            }
            else
            {
                if (ctrlAktuell is clsTischButton)
                {
                    // The control's name and number are set before the database update. If the
                    // update fails, the method returns with the dialog still open.
                    ctrlAktuell.Name = "btnTisch" + xtbTischBearbNr.Text;
                    ((clsTischButton)ctrlAktuell).TischNr = long.Parse(xtbTischBearbNr.Text);
                    ((clsTischButton)ctrlAktuell).Zusatzelement = cbTischBearbZusatz.Checked;

                    if (TischEinstellungenUebernehmen((clsTischButton)ctrlAktuell) == false)
                        return;
                }
                else
                {
                    if (LabelEinstellungenUebernehmen((clsLabel)ctrlAktuell) == false)
                        return;
                }

                // A ticked take-over box switches to EinstellungenUebernehmen. The update methods
                // then write only the ticked groups. The prompt text depends on whether a table or
                // a label was edited.
                if (cbTischBearbUebernSize.Checked == true || cbTischBearbUebernColors.Checked == true || cbTischBearbUebernFontSizeBold.Checked == true || cbTischBearbUebernRundWinkel.Checked == true)
                {
                    TischMenuStatus = enumTischMenuStatus.EinstellungenUebernehmen;
                    lblTischBearbeitenUebern.Text = ctrlAktuell is clsTischButton ? "Tisch anklicken:\nTisch-Einstellungen übernehmen" : "Label anklicken:\nLabel-Einstellungen übernehmen";
                    lblTischBearbeitenUebern.Visible = true;
                    lblTischBearbeitenInfo.Visible = false;
                    ButtonBorderColorAktiv(false, uGroupBoxTischBearb, btnTischLabelBearbeiten);
                }
                else
                {
                    TischMenuStatus = enumTischMenuStatus.TischLabelBearbeiten;
                }
                // Closing the dialog re-enables the other panelRight controls and the room's table
                // panel.
                uGroupBoxTischBearb.Visible = false; 
                foreach (Control control in panelRight.Controls)
                {
                    if (control != uGroupBoxTischBearb)              
                        control.Enabled = true;
                }
                RaumAktuell.TischPanel.Enabled = true;
            }
        }
        #endregion

        #region btnTischBearbAbbrechen_Click
        /// <summary>
        /// Closes the dialog without writing anything, re-enables the same controls as OK, and
        /// returns to the plain edit state.
        /// </summary>
        private void btnTischBearbAbbrechen_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            uGroupBoxTischBearb.Visible = false;
            foreach (Control control in panelRight.Controls)
            {
                if (control != uGroupBoxTischBearb)
                    control.Enabled = true;
            }
            TischMenuStatus = enumTischMenuStatus.TischLabelBearbeiten;
            RaumAktuell.TischPanel.Enabled = true;
        }
        #endregion

        #region btnTischLabelLoeschen_Click
        /// <summary>
        /// Enters delete mode. Unlike the create and edit modes, it shows the graphics.
        /// </summary>
        private void btnTischLabelLoeschen_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            TischMenuStatus = enumTischMenuStatus.TischLabelLoeschen;
            ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);
            lblTischBearbeitenInfo.Visible = false;
            foreach (var grafik in ListGrafik)
            {
                grafik.Visible = true;
            }
        }
        #endregion

        #region btnTischMenuBeenden_Click
        /// <summary>
        /// Leaves the table menu. It re-enables the first button of each room list;
        /// ListBelTischeRaeume is indexed without a count check, so it must hold at least one room.
        /// It then shows the graphics, releases the lock with the same key and table that
        /// btnGrafikMenu_Click requests, and sets a new change GUID.
        /// </summary>
        private void btnTischMenuBeenden_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            TischMenuStatus = enumTischMenuStatus.Kein;
            ListBelTischeRaeume[0].RaumButton.Enabled = true;
            if (ListZimmerRaeume.Count > 0)
                ListZimmerRaeume[0].RaumButton.Enabled = true;
            if (ListGaesteRaeume.Count > 0)
                ListGaesteRaeume[0].RaumButton.Enabled = true;
            foreach (Control control in panelBottom.Controls)
            {
                control.Enabled = true;
            }
            foreach (var grafik in ListGrafik)
            {
                grafik.Visible = true;
            }
            uGroupBoxTisch.Visible = false;
            if (bVerschieben == true)
                VerschiebenRasterShowHide(false);
            //Lock löschen
            help.kalock.Delete_lock(string.Empty, kalock.clsKalock.enumTabellen.When);
            //Änderungsguid ändern
            sIxvazaAendGUID = help.Set_TischplanAenderungGUID();
            // Focus returns to the table number box with its text selected, so the next entry
            // replaces it.
            xtbTischNr.Focus();
            xtbTischNr.SelectAll();
        }
        #endregion

        #region TischAnlegen
        /// <summary>
        /// Used both for new tables and for building existing ones. A database row is written only
        /// in the TischAnlegen state; otherwise only the control is created.
        /// </summary>
        private void TischAnlegen(Int32 ID, Double TischNr, Point location, Size size, Color bgcolor1, Color fontcolor, Single fontsize, Boolean Rund, Int32 Winkel, Boolean Sichtbar, Boolean Zusatzelement)
        {
             // A failed insert shows a message and returns before a control is built, so the list
             // and the database stay in step.
             if (TischMenuStatus == enumTischMenuStatus.TischAnlegen)
             {
                try
                {
                    // Position and size are stored divided by the scale factors. New tables start
                    // with number 0, round and angle 0, visible 1 and persons 1. The tag names the
                    // table as the table plan ObraNix does, which tells tables apart by it.
                    sSQL = "INSERT INTO katpsqltipl (id, tischnummer, raum, buttonx, buttony, sizew, sizeh, buttontag, tischfarbe, tischfarbe2, schriftfarbe, schriftgroesse, schriftart, tischrund, winkel, sichtbar, personen, alternatetable, alternatetable2, zusatzelement) VALUES (" +
                                            ID + ", " + 0 + ", " + RaumAktuell.RaumNr + ", " + (int)(location.X / dblWidthFaktor) + ", " + (int)(location.Y / dblHeightFaktor) + ", " + (int)(size.Width / dblWidthFaktor) + ", " + (int)(size.Height / dblHeightFaktor) +
                                            ", '" + (Zusatzelement ? "Zusatzelement " : "Button ") + ID + "', " + bgcolor1.ToArgb() + ", " + bgcolor1.ToArgb() + ", " + fontcolor.ToArgb() + ", " + fontsize + ", 'Microsoft Sans Serif', 0, 0, 1, 1, 0, 0, " + Convert.ToInt16(Zusatzelement) + ")";
                    cmd.Parameters.Clear();
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                }
                catch (PsqlException psqE)
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, psqE.Message + " \n" + psqE.StackTrace, MessageBoxButtons.OK);
                    return;
                }
                catch (Exception e)
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, e.Message + " \n" + e.StackTrace, MessageBoxButtons.OK);
                    return;
                }
            }
            // A visible table goes on TischPanel and a hidden one on TischPanelZusammengelegt;
            // Zusammengelegt below is the inverse of Sichtbar. The new control becomes
            // ctrlAktuell.
            ListTische.Add(new clsTischButton(ID, Sichtbar == true ? RaumAktuell.TischPanel : RaumAktuell.TischPanelZusammengelegt, size, location, Rund, bgcolor1, fontcolor));
            //Tisch zum Array Tische hinzufügen
            ctrlAktuell = ListTische[ListTische.Count - 1];
            ((clsTischButton)ctrlAktuell).TischNr = TischNr;
            // Only rooms of kind Raum use the stored font size; other rooms share
            // fontTischButtons.
            if (RaumAktuell.Raumart == clsRaum.RaumArt.Raum)
                ((clsTischButton)ctrlAktuell).Font = new System.Drawing.Font("Microsoft Sans Serif", fontsize);
            else
                ((clsTischButton)ctrlAktuell).Font = fontTischButtons;
            ((clsTischButton)ctrlAktuell).Winkel = Winkel;
            ((clsTischButton)ctrlAktuell).Zusammengelegt = !Sichtbar;
            ((clsTischButton)ctrlAktuell).Zusatzelement = Zusatzelement;
            // The drag handlers are shared with labels, and only tables get the reservation hover.
            ctrlAktuell.MouseDown += Control_MouseDown;
            ctrlAktuell.MouseMove += Control_MouseMove;
            ctrlAktuell.MouseUp += Control_MouseUp;
            ctrlAktuell.MouseHover += Tisch_MouseHover;
        }
        #endregion

        #region LabelAnlegen
        /// <summary>
        /// Label counterpart of TischAnlegen. The row is written only in the LabelAnlegen state,
        /// and the label is then always added to ListLabels on the current room's table panel.
        /// </summary>
        private void LabelAnlegen(Int32 ID, String Text, Point location, Color fontcolor, Boolean Fett)
        {
            if (TischMenuStatus == enumTischMenuStatus.LabelAnlegen)
            {
                try
                {
                    // The two ? placeholders are bound in order: first the text, then the tag.
                    // Size is stored as 0 by 0 and the italic and rotated flags as 0.
                    sSQL = "INSERT INTO katpsqllabel (id, bezeichnung, buttonx, buttony, sizew, sizeh, labelfarbe, labelkursiv, labelfett, labeltag, raum, gedreht) VALUES (" +
                                            ID + ", ?, " + (int)(location.X / dblWidthFaktor) + ", " +
                                            (int)(location.Y / dblHeightFaktor) + ", " + 0 + ", " + 0 + ", " + fontcolor.ToArgb() + ", 0, " + Convert.ToInt16(Fett) + ", ?, " + RaumAktuell.RaumNr + ", 0)";
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add(new PsqlParameter("bezeichnung", Text));
                    // Das Tag benennt das Label wie der Tischplan ObraNix, der die Steuerelemente danach benennt
                    cmd.Parameters.Add(new PsqlParameter("labeltag", "Text " + ID + "Raum " + RaumAktuell.RaumNr));
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                }
                catch (PsqlException psqE)
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, psqE.Message + " \n" + psqE.StackTrace, MessageBoxButtons.OK);
                    return;
                }
                catch (Exception e)
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.When, e.Message + " \n" + e.StackTrace, MessageBoxButtons.OK);
                    return;
                }
            }
            // The label is always put on TischPanel, whatever its visibility.
            ListLabels.Add(new clsLabel(ID, RaumAktuell.TischPanel));
            ListLabels[ListLabels.Count - 1].Text = Text;
            ListLabels[ListLabels.Count - 1].Location = location;
            ListLabels[ListLabels.Count - 1].ForeColor = fontcolor;
            ListLabels[ListLabels.Count - 1].Bold = Fett;

            // Only the drag handlers are wired; labels get no hover tooltip.
            ListLabels[ListLabels.Count - 1].MouseDown += Control_MouseDown;
            ListLabels[ListLabels.Count - 1].MouseMove += Control_MouseMove;
            ListLabels[ListLabels.Count - 1].MouseUp += Control_MouseUp;   
        }
        #endregion

        #region Tisch_MouseHover
        // One tooltip for all tables, made on the first hover and disposed with the form.
        private ToolTip tisch_tooltip;

        /// <summary>
        /// Builds the reservation tooltip, but only in reservation mode and only for a table that
        /// has reservations.
        /// </summary>
        private void Tisch_MouseHover(Object sender, EventArgs e)
        {
            if(bTischreservierung == true)
            {
                if (((clsTischButton)sender).Reservierungen.Count > 0)
                {
                    // One tooltip serves every hover, with a 20-second display time.
                    if (tisch_tooltip == null)
                        tisch_tooltip = new ToolTip(components);
                    // These settings are applied again on every hover, and AutoPopDelay is in
                    // milliseconds.
                    tisch_tooltip.IsBalloon = true;
                    tisch_tooltip.InitialDelay = 0;
                    tisch_tooltip.ToolTipIcon = ToolTipIcon.Info;
                    tisch_tooltip.ToolTipTitle = "Reservierungs-Info";
                    tisch_tooltip.AutoPopDelay = 20000;
                    String tooltip_text = string.Empty;

                    // Reservations with status Erledigt are skipped. Each other one adds its
                    // status, its time range in HH:mm, guest lines, counts and both remarks.
                    foreach (clsReservierung reservierung in ((clsTischButton)sender).Reservierungen)
                    {
                        if (reservierung.Status == clsReservierung.enumStatus.Erledigt)
                        {
                            continue;
                        }
                        tooltip_text += reservierung.StatusBezeichnung + Environment.NewLine;
                        tooltip_text += reservierung.ZeitVon.ToString("HH:mm") + "-" + reservierung.ZeitBis.ToString("HH:mm") + Environment.NewLine;
                        // With guest info, each row of the two-dimensional array gives one line.
                        // Column 3 is a prefix shown when not empty, and column 1 is always added.
                        // A room number above 0 in column 0 adds the room and the departure date
                        // from column 2; otherwise column 4 is shown as the guest number.
                        if (reservierung.HotelGaesteInfo != null && reservierung.HotelGaesteInfo.Length > 0)
                        {
                            for (int i = 0; i < reservierung.HotelGaesteInfo.GetLength(0); i++)
                            {
                                if (!string.IsNullOrEmpty(reservierung.HotelGaesteInfo[i, 3].ToString()))
                                    tooltip_text += reservierung.HotelGaesteInfo[i, 3] + ": ";
                                tooltip_text += reservierung.HotelGaesteInfo[i, 1];
                                if ((int)reservierung.HotelGaesteInfo[i, 0] > 0)
                                {
                                    tooltip_text += " Zimmer " + reservierung.HotelGaesteInfo[i, 0];
                                    tooltip_text += " Abreise " + ((DateTime)reservierung.HotelGaesteInfo[i, 2]).ToString("dd.MM.yyyy") + Environment.NewLine;
                                }
                                else
                                {
                                    tooltip_text += " Gastnummer: " + reservierung.HotelGaesteInfo[i, 4];
                                }
                            }
                            tooltip_text += Environment.NewLine;
                        }
                        else
                        {
                            // Without guest info, the name is built from the non-empty parts. A
                            // line break follows only if at least one part is non-empty.
                            if (reservierung.Anrede != string.Empty)
                                tooltip_text += reservierung.Anrede + " ";
                            if (reservierung.Titel != string.Empty)
                                tooltip_text += reservierung.Titel + " ";
                            if (reservierung.Vorname != string.Empty)
                                tooltip_text += reservierung.Vorname + " ";
                            tooltip_text += reservierung.Nachname;
                            if (reservierung.Anrede != string.Empty || reservierung.Titel != string.Empty || reservierung.Vorname != string.Empty || reservierung.Nachname!= string.Empty)
                                tooltip_text += Environment.NewLine;
                        }
                        tooltip_text += "Personen: " + reservierung.Personen + Environment.NewLine;
                        // Child and infant counts appear only when they are not zero.
                        if (reservierung.Kinder != 0)
                            tooltip_text += "Kinder: " + reservierung.Kinder + Environment.NewLine;
                        if (reservierung.Kleinkinder != 0)
                            tooltip_text += "Kleinkinder: " + reservierung.Kleinkinder + Environment.NewLine;
                        tooltip_text += "Bemerkung: " + reservierung.Bemerkung + Environment.NewLine;
                        tooltip_text += "Bemerkung intern: " + reservierung.BemerkungIntern;
                        // A blank line separates reservations, judged by position in the full
                        // list, so none is added after the last entry.
                        if (((clsTischButton)sender).Reservierungen.IndexOf(reservierung) < ((clsTischButton)sender).Reservierungen.Count - 1)
                            tooltip_text += Environment.NewLine + Environment.NewLine;
                    }
                    // When every reservation is Erledigt, the text stays empty, SetToolTip is not
                    // called, and any text set on an earlier hover stays.
                    if (tooltip_text != string.Empty)
                        tisch_tooltip.SetToolTip(((Control)sender), tooltip_text);
                }
            }
        }
        #endregion

        #region btnGrafikMenu_Click
        /// <summary>
        /// The graphics menu opens only for rooms of kind Raum.
        /// </summary>
        private void btnGrafikMenu_Click(object sender, EventArgs e)
        {
            if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum)
                return;

            // The first room buttons are disabled before the lock is requested and enabled again
            // if the request fails.
            ListBelTischeRaeume[0].RaumButton.Enabled = false;
            if (ListZimmerRaeume.Count > 0)
                ListZimmerRaeume[0].RaumButton.Enabled = false;
            if (ListGaesteRaeume.Count > 0)
                ListGaesteRaeume[0].RaumButton.Enabled = false;
            // When the merge button shows orange, its own click handler runs before the lock
            // request.
            if (btnTischZusammen.BackColor == Color.Orange)
                btnTischZusammen_Click(btnTischZusammen, new EventArgs());

            //Lock anfordern
            if (!help.kalock.Try_insert_lock(string.Empty, kalock.clsKalock.enumTabellen.When, true))
            {
                ListBelTischeRaeume[0].RaumButton.Enabled = true;
                if (ListZimmerRaeume.Count > 0)
                    ListZimmerRaeume[0].RaumButton.Enabled = true;
                if (ListGaesteRaeume.Count > 0)
                    ListGaesteRaeume[0].RaumButton.Enabled = true;
                return;
            }
            
            // After the lock is held, TischplanAenderungPruefen runs with (false, true), and only
            // then is the graphics group shown.
            TischplanAenderungPruefen(false, true);

            uGroupBoxGrafik_Show();
        }
        #endregion
    }
}
