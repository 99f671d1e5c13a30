/*
 * Mouse handlers shared by the table buttons, labels and graphics on the room plan. What each
 * mouse event does depends on TischMenuStatus, GrafikMenuStatus and bVerschieben. On move, the
 * hover position picks ResizeMode and the cursor, and a left-button drag then moves or resizes the
 * control within the panel and a minimum size, calling VerschiebenRasterfarbeUndAndocken. On
 * release, the click is completed: a table is opened or put back from the joined panel, the edit
 * box is shown, settings are copied, or a row is deleted; otherwise the new position, and in edit
 * modes the size, is written through the shared cmd. Both handlers rely on the same fields:
 * ResizeMode, ctrlAktuell, locMouseDownRel, locMouseDownAbs and sizeBeforeResize.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Pervasive.Data.SqlClient;
using kahelp;
using kalog;
using kalock;
using enumTabellen = kalog.clsKalog.enumTabellen;

namespace Tischplan
{
    public partial class formTischplan : Form
    {
        #region Form Control
        //Action, wenn auf Tisch(button) oder Label geklickt wird
        private void Control_MouseMove(object sender, MouseEventArgs e)
        {
            // In delete mode the control is only a target and cannot be dragged. The cursor is
            // SizeAll while the pointer is inside the control and Default once it leaves, so the
            // user can see whether releasing will delete. While a button is held, the control
            // keeps getting moves with coordinates outside its bounds, which is why negative or
            // oversized e.X and e.Y are tested.
            if ((TischMenuStatus == enumTischMenuStatus.TischLabelLoeschen && (sender is clsTischButton || sender is clsLabel))
                || (GrafikMenuStatus == enumGrafikMenuStatus.GrafikLoeschen && sender is clsGrafik))
            {
                if (e.X > ((Control)sender).Width || e.Y > ((Control)sender).Height || e.X < 0 || e.Y < 0)
                {
                    ((Control)sender).Cursor = Cursors.Default;
                }
                else
                {
                    ((Control)sender).Cursor = Cursors.SizeAll;
                }
                return;
            }
            // Nothing can be dragged when moving is off or a table or label edit is still open.
            // The table menu and the graphic menu also lock out each other's controls: a graphic
            // while a table mode is active, or a table or label while a graphic mode is active.
            if (!(bVerschieben && TischMenuStatus != enumTischMenuStatus.TischLabelInBearbeitung)
                || ((TischMenuStatus != enumTischMenuStatus.Kein && sender is clsGrafik) 
                || (GrafikMenuStatus != enumGrafikMenuStatus.Kein && !(sender is clsGrafik))))
            {
                ((Control)sender).Cursor = Cursors.Default;
                return;
            }
            // Plain move path, taken by graphics outside GrafikBearbeiten, by every label, and by
            // tables unless they are in an edit or create mode with an angle that is a multiple of
            // 90. A table rotated by, for example, 45 degrees therefore lands here even in edit
            // mode, so it can be moved but not resized.
            if (bVerschieben && ((sender is clsGrafik && GrafikMenuStatus != enumGrafikMenuStatus.GrafikBearbeiten)
                || (sender is clsTischButton && !((TischMenuStatus == enumTischMenuStatus.TischLabelBearbeiten
                    || TischMenuStatus == enumTischMenuStatus.TischAnlegen
                    || TischMenuStatus == enumTischMenuStatus.LabelAnlegen)
                    && ((clsTischButton)sender).Winkel % 90 == 0))
                || (sender is clsLabel)))
            {
                // Hovering only shows the move cursor and changes no state.
                if (e.Button == MouseButtons.None)
                {
                    ((Control)sender).Cursor = Cursors.SizeAll;
                }
                if (e.Button == MouseButtons.Left)
                {
                    // A left-button drag moves the control; these two flags are the ones the
                    // resize path below passes as true when ResizeMode is not Move.
                    VerschiebenRasterfarbeUndAndocken(false, false, (Control)sender, e.Location);
                }
                return;
            }
            // Resize path, reached only by graphics in GrafikBearbeiten and by tables in an edit
            // or create mode whose angle is a multiple of 90, because rotated tables and all
            // labels have already returned above.
            if ((sender is clsGrafik && GrafikMenuStatus == enumGrafikMenuStatus.GrafikBearbeiten)
                || (sender is clsTischButton && (TischMenuStatus == enumTischMenuStatus.TischLabelBearbeiten
                    || TischMenuStatus == enumTischMenuStatus.TischAnlegen
                    || TischMenuStatus == enumTischMenuStatus.LabelAnlegen)))
            {
                // Hovering over a different graphic makes it the current one. The previous
                // graphic, if any, loses its Bearbeiten flag so only one is marked at a time, and
                // the file name and size-mode box are switched to the new one.
                if (sender is clsGrafik && ((Control)sender) != ctrlAktuell)
                {
                    if (ctrlAktuell is clsGrafik)
                        ((clsGrafik)ctrlAktuell).Bearbeiten = false;
                    ctrlAktuell = (Control)sender;
                    ((clsGrafik)ctrlAktuell).Bearbeiten = true;
                    lblGrafikFileName.Text = ((clsGrafik)ctrlAktuell).FileName;
                    // SizeMode maps to combo positions Normal=0, AutoSize=1, StretchImage=2; any
                    // other mode, such as Zoom or CenterImage, leaves the combo selection as it
                    // was.
                    switch (((clsGrafik)ctrlAktuell).SizeMode)
                    {
                        case PictureBoxSizeMode.Normal:
                            comboGrafikSizeMode.SelectedIndex = 0;
                            break;
                        case PictureBoxSizeMode.AutoSize:
                            comboGrafikSizeMode.SelectedIndex = 1;
                            break;
                        case PictureBoxSizeMode.StretchImage:
                            comboGrafikSizeMode.SelectedIndex = 2;
                            break;
                        default:
                            break;
                    }
                    //Grafikeigenschaften anzeigen
                }

                // With no button pressed, the pointer position sets ResizeMode, which the drag
                // branch below reads on later moves. Corners are tested before edges, so a point
                // inside both a horizontal and a vertical 4-pixel band counts as a corner.
                if (e.Button == MouseButtons.None)
                {
                    // An AutoSize picture takes its size from its image, so only moving is offered
                    // and no resize cursor appears.
                    if (sender is clsGrafik && ((clsGrafik)sender).SizeMode == PictureBoxSizeMode.AutoSize)
                    {
                        // Keine resize-Cursor anzeigen
                        ResizeMode = enumControlResize.Move;
                        ((Control)sender).Cursor = Cursors.SizeAll;
                        return;
                    }
                    // Each band is 4 pixels wide. On a 100x50 control, (2, 3) is the top-left
                    // corner, (98, 2) is top-right because 98 >= 96 and 2 <= 4, (50, 48) is the
                    // bottom edge because 48 >= 46, and (50, 25) is the inner area, which means
                    // Move.
                    if (e.Location.X <= 4 && e.Location.Y <= 4)
                    {
                        ResizeMode = enumControlResize.LinksOben;
                        ((Control)sender).Cursor = Cursors.SizeNWSE;
                    }
                    else if (e.Location.X >= ((Control)sender).Width - 4 && e.Location.Y <= 4)
                    {
                        ResizeMode = enumControlResize.RechtsOben;
                        ((Control)sender).Cursor = Cursors.SizeNESW;
                    }
                    else if (e.Location.X >= ((Control)sender).Width - 4 && e.Location.Y >= ((Control)sender).Height - 4)
                    {
                        ResizeMode = enumControlResize.RechtsUnten;
                        ((Control)sender).Cursor = Cursors.SizeNWSE;
                    }
                    else if (e.Location.X <= 4 && e.Location.Y >= ((Control)sender).Height - 4)
                    {
                        ResizeMode = enumControlResize.LinksUnten;
                        ((Control)sender).Cursor = Cursors.SizeNESW;
                    }
                    else if (e.Location.Y <= 4)
                    {
                        ResizeMode = enumControlResize.Oben;
                        ((Control)sender).Cursor = Cursors.SizeNS;
                    }
                    else if (e.Location.Y >= ((Control)sender).Height - 4)
                    {
                        ResizeMode = enumControlResize.Unten;
                        ((Control)sender).Cursor = Cursors.SizeNS;
                    }
                    else if (e.Location.X <= 4)
                    {
                        ResizeMode = enumControlResize.Links;
                        ((Control)sender).Cursor = Cursors.SizeWE;
                    }
                    else if (e.Location.X >= ((Control)sender).Width - 4)
                    {
                        ResizeMode = enumControlResize.Rechts;
                        ((Control)sender).Cursor = Cursors.SizeWE;
                    }
                    else
                    {
                        ResizeMode = enumControlResize.Move;
                        ((Control)sender).Cursor = Cursors.SizeAll;
                    }
                }
                else if (e.Button == MouseButtons.Left)
                {

                    // The drag works from reference values: locMouseDownRel is the grab point
                    // inside the control, locMouseDownAbs its starting location and
                    // sizeBeforeResize its starting size. Move changes no size here and leaves the
                    // moving to the helper call after the switch.
                    switch (ResizeMode)
                    {
                        case enumControlResize.Move:
                            break;

                        // Left edge, with the right edge kept fixed. e.X is relative to the
                        // control's current left, so Left + e.X - locMouseDownRel.X is the new
                        // left, and the width changes by the opposite amount. Example: Left 100,
                        // Width 80, grab X 2 and pointer at e.X -8 give Left 90 and Width 90.
                        case enumControlResize.Links:
                            // Past the panel's left side, the control is pinned to X 0 and widened
                            // by its old Left, so the right edge still does not move. Past the
                            // point where the width would drop below iTischMinWidthHeight, Left
                            // stops at the starting right edge minus that minimum. Example: start
                            // X 100, width 80, minimum 20 give a largest Left of 160 with width
                            // 20, keeping the right edge at 180.
                            if (((Control)sender).Left + e.X - locMouseDownRel.X < 0)
                            {
                                ((Control)sender).Width += ((Control)sender).Left;
                                ((Control)sender).Left = 0;
                            }
                            else if (((Control)sender).Left + e.X - locMouseDownRel.X > locMouseDownAbs.X + sizeBeforeResize.Width - iTischMinWidthHeight)
                            {
                                ((Control)sender).Left = locMouseDownAbs.X + sizeBeforeResize.Width - iTischMinWidthHeight;
                                ((Control)sender).Width = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Left += e.X - locMouseDownRel.X;
                                ((Control)sender).Width += locMouseDownRel.X - e.X;
                            }
                            break;

                        // Right edge, with Left unchanged, so the new width is the starting width
                        // plus how far the pointer moved from the grab point. Example: width 80
                        // grabbed at X 78, pointer at e.X 100 gives width 102. The width is capped
                        // so the control ends at the panel's right side and is floored at
                        // iTischMinWidthHeight.
                        case enumControlResize.Rechts:
                            if (((Control)sender).Left + sizeBeforeResize.Width + e.X - locMouseDownRel.X > RaumAktuell.TischPanel.Width)
                                ((Control)sender).Width = RaumAktuell.TischPanel.Width - ((Control)sender).Location.X;
                            else if (sizeBeforeResize.Width + e.X - locMouseDownRel.X < iTischMinWidthHeight)
                            {
                                ((Control)sender).Width = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Width = sizeBeforeResize.Width + e.X - locMouseDownRel.X;
                            }
                            break;

                        // Top edge: the left-edge rule on the vertical axis. The bottom edge stays
                        // fixed, Top is pinned to 0 above the panel, and the height stops at
                        // iTischMinWidthHeight.
                        case enumControlResize.Oben:
                            if (((Control)sender).Top + e.Y - locMouseDownRel.Y < 0)
                            {
                                ((Control)sender).Height += ((Control)sender).Top;
                                ((Control)sender).Top = 0;
                            }
                            else if (((Control)sender).Top + e.Y - locMouseDownRel.Y > locMouseDownAbs.Y + sizeBeforeResize.Height - iTischMinWidthHeight)
                            {
                                ((Control)sender).Top = locMouseDownAbs.Y + sizeBeforeResize.Height - iTischMinWidthHeight;
                                ((Control)sender).Height = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Top += e.Y - locMouseDownRel.Y;
                                ((Control)sender).Height += locMouseDownRel.Y - e.Y;
                            }
                            break;

                        // Bottom edge: the right-edge rule on the vertical axis, capped at the
                        // panel's height and floored at the minimum.
                        case enumControlResize.Unten:
                            if (((Control)sender).Top + sizeBeforeResize.Height + e.Y - locMouseDownRel.Y > RaumAktuell.TischPanel.Height)
                                ((Control)sender).Height = RaumAktuell.TischPanel.Height - ((Control)sender).Location.Y;
                            else if (sizeBeforeResize.Height + e.Y - locMouseDownRel.Y < iTischMinWidthHeight)
                            {
                                ((Control)sender).Height = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Height = sizeBeforeResize.Height + e.Y - locMouseDownRel.Y;
                            }
                            break;

                        // Corners run the matching horizontal and vertical edge rules one after
                        // the other. Each axis is clamped on its own, so one axis can hit a limit
                        // while the other keeps following the pointer.
                        case enumControlResize.LinksOben:
                            if (((Control)sender).Left + e.X - locMouseDownRel.X < 0)
                            {
                                ((Control)sender).Width += ((Control)sender).Left;
                                ((Control)sender).Left = 0;
                            }
                            else if (((Control)sender).Left + e.X - locMouseDownRel.X > locMouseDownAbs.X + sizeBeforeResize.Width - iTischMinWidthHeight)
                            {
                                ((Control)sender).Left = locMouseDownAbs.X + sizeBeforeResize.Width - iTischMinWidthHeight;
                                ((Control)sender).Width = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Left += e.X - locMouseDownRel.X;
                                ((Control)sender).Width += locMouseDownRel.X - e.X;
                            }
                            if (((Control)sender).Top + e.Y - locMouseDownRel.Y < 0)
                            {
                                ((Control)sender).Height += ((Control)sender).Top;
                                ((Control)sender).Top = 0;
                            }
                            else if (((Control)sender).Top + e.Y - locMouseDownRel.Y > locMouseDownAbs.Y + sizeBeforeResize.Height - iTischMinWidthHeight)
                            {
                                ((Control)sender).Top = locMouseDownAbs.Y + sizeBeforeResize.Height - iTischMinWidthHeight;
                                ((Control)sender).Height = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Top += e.Y - locMouseDownRel.Y;
                                ((Control)sender).Height += locMouseDownRel.Y - e.Y;
                            }
                            break;

                        // Top-right: the right-edge width rule, then the top-edge rule.
                        case enumControlResize.RechtsOben:
                            if (((Control)sender).Left + sizeBeforeResize.Width + e.X - locMouseDownRel.X > RaumAktuell.TischPanel.Width)
                                ((Control)sender).Width = RaumAktuell.TischPanel.Width - ((Control)sender).Location.X;
                            else if (sizeBeforeResize.Width + e.X - locMouseDownRel.X < iTischMinWidthHeight)
                                ((Control)sender).Width = iTischMinWidthHeight;
                            else
                                ((Control)sender).Width = sizeBeforeResize.Width + e.X - locMouseDownRel.X;
                            if (((Control)sender).Top + e.Y - locMouseDownRel.Y < 0)
                            {
                                ((Control)sender).Height += ((Control)sender).Top;
                                ((Control)sender).Top = 0;
                            }
                            else if (((Control)sender).Top + e.Y - locMouseDownRel.Y > locMouseDownAbs.Y + sizeBeforeResize.Height - iTischMinWidthHeight)
                            {
                                ((Control)sender).Top = locMouseDownAbs.Y + sizeBeforeResize.Height - iTischMinWidthHeight;
                                ((Control)sender).Height = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Top += e.Y - locMouseDownRel.Y;
                                ((Control)sender).Height += locMouseDownRel.Y - e.Y;
                            }
                            break;

                        // Bottom-right: the right-edge width rule, then the bottom-edge height
                        // rule, each capped by the panel.
                        case enumControlResize.RechtsUnten:
                            if (((Control)sender).Left + sizeBeforeResize.Width + e.X - locMouseDownRel.X > RaumAktuell.TischPanel.Width)
                                ((Control)sender).Width = RaumAktuell.TischPanel.Width - ((Control)sender).Location.X;
                            else if (sizeBeforeResize.Width + e.X - locMouseDownRel.X < iTischMinWidthHeight)
                                ((Control)sender).Width = iTischMinWidthHeight;
                            else
                                ((Control)sender).Width = sizeBeforeResize.Width + e.X - locMouseDownRel.X;
                            if (((Control)sender).Top + sizeBeforeResize.Height + e.Y - locMouseDownRel.Y > RaumAktuell.TischPanel.Height)
                                ((Control)sender).Height = RaumAktuell.TischPanel.Height - ((Control)sender).Location.Y;
                            else if (sizeBeforeResize.Height + e.Y - locMouseDownRel.Y < iTischMinWidthHeight)
                                ((Control)sender).Height = iTischMinWidthHeight;
                            else
                                ((Control)sender).Height = sizeBeforeResize.Height + e.Y - locMouseDownRel.Y;
                            break;

                        // Bottom-left: the left-edge rule with the right side fixed, then the
                        // bottom-edge rule.
                        case enumControlResize.LinksUnten:
                            if (((Control)sender).Left + e.X - locMouseDownRel.X < 0)
                            {
                                ((Control)sender).Width += ((Control)sender).Left;
                                ((Control)sender).Left = 0;
                            }
                            else if (((Control)sender).Left + e.X - locMouseDownRel.X > locMouseDownAbs.X + sizeBeforeResize.Width - iTischMinWidthHeight)
                            {
                                ((Control)sender).Left = locMouseDownAbs.X + sizeBeforeResize.Width - iTischMinWidthHeight;
                                ((Control)sender).Width = iTischMinWidthHeight;
                            }
                            else
                            {
                                ((Control)sender).Left += e.X - locMouseDownRel.X;
                                ((Control)sender).Width += locMouseDownRel.X - e.X;
                            }
                            if (((Control)sender).Top + sizeBeforeResize.Height + e.Y - locMouseDownRel.Y > RaumAktuell.TischPanel.Height)
                                ((Control)sender).Height = RaumAktuell.TischPanel.Height - ((Control)sender).Location.Y;
                            else if (sizeBeforeResize.Height + e.Y - locMouseDownRel.Y < iTischMinWidthHeight)
                                ((Control)sender).Height = iTischMinWidthHeight;
                            else
                                ((Control)sender).Height = sizeBeforeResize.Height + e.Y - locMouseDownRel.Y;
                            break;
                    }
                    // A resized table's SizeOrig is kept equal to the size just set by the drag.
                    if (sender is clsTischButton)
                        ((clsTischButton)sender).SizeOrig = ((Control)sender).Size;
                    // The flags are true only for a real resize; in Move mode the call gets the
                    // same false, false arguments as the plain move path.
                    VerschiebenRasterfarbeUndAndocken(ResizeMode != enumControlResize.Move, ResizeMode != enumControlResize.Move, (Control)sender, e.Location);
                }
            }
        }

        private void Control_MouseUp(object sender, MouseEventArgs e)
        {
            // While a table or label edit is still open, releases are ignored completely, leaving
            // the hint label and all data as they are.
            if (TischMenuStatus == enumTischMenuStatus.TischLabelInBearbeitung)
                return;
            // The hint label is hidden on every other release, before any branch can return.
            if (lblTischZeichnenVerschieben != null)
                lblTischZeichnenVerschieben.Visible = false;
            if (sender is clsTischButton || sender is clsLabel)
            {
                // While the room or graphic group box is open, clicks on tables and labels do
                // nothing.
                if ((uGroupBoxRaum != null && uGroupBoxRaum.Visible) || (uGroupBoxGrafik != null && uGroupBoxGrafik.Visible))
                    return;
                //Wenn bInfo, Menüpunkt "Reservierungen anzeigen" aktiv
                if (bResInfo && sender is clsTischButton && ((clsTischButton)sender).Reservierungen.Count > 0)
                {
                    // The reservation form is created once and reused. It gets the table number,
                    // the date from dtPickerRes and the table's reservation list, and its Refresh
                    // flag, read after form_show, decides whether the plan's reservations are
                    // reloaded. Tables without reservations fall through to normal click handling.
                    if (formTischplanRes == null) formTischplanRes = new formTischplanRes(this);
                    formTischplanRes.Width = this.Width;
                    formTischplanRes.form_show((long)((clsTischButton)sender).TischNr, dtPickerRes.Value, ((clsTischButton)sender).Reservierungen);
                    if (formTischplanRes.Refresh) RefreshReservierungen();
                    return;
                }
                // Click handling runs when moving is off or in the edit, copy-settings and delete
                // modes. With moving on in any other mode, the release goes straight to the
                // position save at the end; click cases below that break instead of returning also
                // reach it.
                if (!bVerschieben
                    || TischMenuStatus == enumTischMenuStatus.TischLabelBearbeiten 
                    || TischMenuStatus == enumTischMenuStatus.EinstellungenUebernehmen
                    || TischMenuStatus == enumTischMenuStatus.TischLabelLoeschen)
                {
                    //Wenn Tisch auf Hauptplan zurückgelegt werden soll
                    if (sender is clsTischButton && RaumAktuell.Raumart == clsRaum.RaumArt.Raum && ((clsTischButton)sender).Zusammengelegt)
                    {
                        // The update runs before the table is moved, so a failing update leaves it
                        // in the joined panel; the handlers show the error and set its location
                        // back to locMouseDownAbs. The method returns either way, so nothing is
                        // saved below.
                        try
                        {
                            // cmd is shared by every statement in this file, so old parameters are
                            // cleared before each new CommandText.
                            cmd.Parameters.Clear();
                            sSQL = "UPDATE katpsqltipl SET sichtbar = 1 WHERE id = " + ((clsTischButton)sender).ID;
                            cmd.CommandText = sSQL;
                            cmd.ExecuteNonQuery();
                            ((clsTischButton)sender).Parent = RaumAktuell.TischPanel;
                            ((clsTischButton)sender).BringToFront();
                            ((clsTischButton)sender).Zusammengelegt = false;
                            if (RaumAktuell.TischPanelZusammengelegt.Controls.Count == 0)
                            {
                                btnTischZusammen_Click(btnTischZusammen, new EventArgs());
                            }
                        }
                        catch (PsqlException psqle)
                        {
                            help.log.Show_MessageBox(enumTabellen.unused, psqle.Message + " \n" + psqle.StackTrace, MessageBoxButtons.OK);
                            ((clsTischButton)sender).Location = locMouseDownAbs;
                        }
                        catch (Exception ex)
                        {
                            help.log.Show_MessageBox(enumTabellen.unused, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                            ((clsTischButton)sender).Location = locMouseDownAbs;
                        }
                        return;
                    }
                    switch (TischMenuStatus)
                    {
                        //Wenn Tisch belegt wird
                        case enumTischMenuStatus.Kein:
                            // In the normal mode, a click on a table that is not an extra element
                            // leads to closing the plan; extra elements and labels do nothing.
                            if (sender is clsTischButton)
                            {
                                if (!((clsTischButton)sender).Zusatzelement)
                                {
                                    // TischNr 0 counts as no number: instead of closing, the user
                                    // is sent to xtbTischNr with its text selected.
                                    if (((clsTischButton)sender).TischNr == 0)
                                    {
                                        help.log.Show_MessageBox(enumTabellen.unused, "Sie müssen eine TischNr angeben", MessageBoxButtons.OK);
                                        xtbTischNr.Focus();
                                        xtbTischNr.SelectAll();
                                    }
                                    else
                                    {
                                        // returnValue and dblTischNr are set before Close, so they
                                        // hold the choice once the form has closed. Quick
                                        // reservation (bResSchnell) applies only to tables in a
                                        // room of type Raum; otherwise the table is opened.
                                        if (bResSchnell && ((clsTischButton)sender).Raum.Raumart == clsRaum.RaumArt.Raum)
                                        {
                                            returnValue = enumReturnValue.Reservierung_S;
                                        }
                                        else {
                                            returnValue = enumReturnValue.TischOeffnen; 
                                        }
                                        dblTischNr = ((clsTischButton)sender).TischNr;
                                        this.Close();
                                    }
                                }
                            }
                            break;

                        //WenN auf Control geklickt, GroupBox anzeigen
                        case enumTischMenuStatus.TischLabelBearbeiten:
                            // Only a real click opens the edit box. Both the control's location
                            // and the pointer position must equal the reference values, so any
                            // drag, even by one pixel, skips it.
                            if (locMouseDownAbs == ((Control)sender).Location && locMouseDownRel == e.Location)
                                uGroupBoxTischBearb_Show();
                            break;

                        //Wenn auf Control geklickt, Einstellungen übernehmen
                        case enumTischMenuStatus.EinstellungenUebernehmen:
                            // Settings are copied onto the clicked table or label; other control
                            // types are ignored here.
                            if (sender is clsTischButton)
                                TischEinstellungenUebernehmen((clsTischButton)sender);
                            if (sender is clsLabel)
                                LabelEinstellungenUebernehmen((clsLabel)sender);
                            break;

                        //Wenn auf Control geklickt, löschen
                        case enumTischMenuStatus.TischLabelLoeschen:
                            // Deleting is allowed only in a room of type Raum and only when the
                            // button is released over the control, so dragging off cancels. It is
                            // refused for an occupied table.
                            if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum) return;
                            if (e.X > ((Control)sender).Width || e.Y > ((Control)sender).Height || e.X < 0 || e.Y < 0) return;
                            if (sender is clsTischButton && ((clsTischButton)sender).Belegt)
                            {
                                help.log.Show_MessageBox(enumTabellen.unused, "Tisch zuerst abschließen", MessageBoxButtons.OK);
                                return;
                            }
                            // The row is deleted before the control leaves its list and is
                            // disposed, so a database error keeps both. The error is shown and the
                            // case breaks instead of returning.
                            try
                            {
                                cmd.Parameters.Clear();
                                if (sender is clsTischButton)
                                {
                                    sSQL = "DELETE katpsqltipl WHERE id = " + ((clsTischButton)sender).ID;
                                    cmd.CommandText = sSQL;
                                    cmd.ExecuteNonQuery();

                                    // Tables are released through DisposeTisch, while labels and
                                    // graphics call Dispose directly.
                                    ListTische.Remove((clsTischButton)sender);
                                    ((clsTischButton)sender).DisposeTisch();
                                }
                                if (sender is clsLabel)
                                {
                                    sSQL = "DELETE katpsqllabel WHERE id = " + ((clsLabel)sender).ID;
                                    cmd.CommandText = sSQL;
                                    cmd.ExecuteNonQuery();

                                    ListLabels.Remove((clsLabel)sender);
                                    ((clsLabel)sender).Dispose();
                                }
                                return;
                            }
                            catch (PsqlException psqle)
                            {
                                help.log.Show_MessageBox(enumTabellen.unused, psqle.Message + " \n" + psqle.StackTrace, MessageBoxButtons.OK);
                            }
                            catch (Exception ex)
                            {
                                help.log.Show_MessageBox(enumTabellen.unused, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
            else if (sender is clsGrafik && GrafikMenuStatus == enumGrafikMenuStatus.GrafikLoeschen)
            {
                // Graphics in GrafikLoeschen follow the same delete rule. A release outside
                // cancels; otherwise the row in katpsqlbitm goes first, then the list entry and
                // the control. This branch always returns.
                if (e.X > ((Control)sender).Width || e.Y > ((Control)sender).Height || e.X < 0 || e.Y < 0) return;
                try
                {
                    sSQL = "DELETE katpsqlbitm WHERE id = " + ((clsGrafik)sender).ID;
                    cmd.Parameters.Clear();
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();

                    ListGrafik.Remove((clsGrafik)sender);
                    ((clsGrafik)sender).Dispose();
                }
                catch (PsqlException psqle)
                {
                    help.log.Show_MessageBox(enumTabellen.unused, psqle.Message + " \n" + psqle.StackTrace, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    help.log.Show_MessageBox(enumTabellen.unused, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                }
                return;
            }
            //ggf die neue Position in der DB speichern
            if (!bVerschieben)
                return;
            // With moving on and neither edit mode active, only the position is stored. Screen
            // coordinates are divided by dblWidthFaktor and dblHeightFaktor and truncated to int,
            // so X 301 with a factor of 1.5 is stored as 200.
            if (GrafikMenuStatus != enumGrafikMenuStatus.GrafikBearbeiten && TischMenuStatus != enumTischMenuStatus.TischLabelBearbeiten)
            {
                try
                {
                    lblTischZeichnenVerschieben.Visible = false;
                    if (sender is clsTischButton)
                    {
                        // Only a table that does not overlap another table gets a new UPDATE. An
                        // overlap has been joined or refused in Tischueberlappung, so nothing is
                        // saved here. The position is read from ctrlAktuell, not from sender.
                        if (Tischueberlappung((clsTischButton)sender)) return;
                        sSQL = "UPDATE katpsqltipl SET buttonx = " + (int)(ctrlAktuell.Location.X / dblWidthFaktor) + ", buttony = " + (int)(ctrlAktuell.Location.Y / dblHeightFaktor) + " WHERE id = " + ((clsTischButton)ctrlAktuell).ID;
                    }
                        // Labels and graphics store their own location in their own tables.
                        if (sender is clsLabel)
                        sSQL = "UPDATE katpsqllabel SET buttonx = " + (int)(((Control)sender).Location.X / dblWidthFaktor) + ", buttony = " + (int)(((Control)sender).Location.Y / dblHeightFaktor) + " WHERE id = " + ((clsLabel)sender).ID;
                    if (sender is clsGrafik)
                        sSQL = "UPDATE katpsqlbitm SET buttonx = " + (int)(((Control)sender).Location.X / dblWidthFaktor) + ", buttony = " + (int)(((Control)sender).Location.Y / dblHeightFaktor) + " WHERE id = " + ((clsGrafik)sender).ID;

                    cmd.Parameters.Clear();
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();

                    // OverlappingControlsHierarchy runs only after a successful update; an
                    // exception from the update skips it.
                    OverlappingControlsHierarchy();
                }
                catch (PsqlException psqle)
                {
                    help.log.Show_MessageBox(enumTabellen.unused, psqle.Message + " \n" + psqle.StackTrace, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    help.log.Show_MessageBox(enumTabellen.unused, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                }
            }
            else
            {
                // In an edit mode, a release saves only when location or size differs from the
                // reference values, so a plain click that showed the edit box writes nothing.
                // Position and size are scaled by the same two factors.
                if (locMouseDownAbs != ((Control)sender).Location || sizeBeforeResize != ((Control)sender).Size)
                {
                    lblTischZeichnenVerschieben.Visible = false;

                    //SQL-Update
                    if (sender is clsTischButton)
                    {
                        sSQL = "UPDATE katpsqltipl SET buttonx = " + (int)(((clsTischButton)sender).Left / dblWidthFaktor) + ", buttony = " + (int)(((clsTischButton)sender).Top / dblHeightFaktor)
                            + ", sizew = " + (int)(((clsTischButton)sender).Width / dblWidthFaktor) + ", sizeh = " + (int)(((clsTischButton)sender).Height / dblHeightFaktor)
                            + " WHERE id = " + ((clsTischButton)sender).ID;
                    }
                    if (sender is clsLabel)
                        sSQL = "UPDATE katpsqllabel SET buttonx = " + (int)(((clsLabel)sender).Left / dblWidthFaktor) + ", buttony = " + (int)(((clsLabel)sender).Top / dblHeightFaktor)
                            + ", sizew = " + (int)(((clsLabel)sender).Width / dblWidthFaktor) + ", sizeh = " + (int)(((clsLabel)sender).Height / dblHeightFaktor)
                            + " WHERE id = " + ((clsLabel)sender).ID;
                    if (sender is clsGrafik)
                    {
                        // A graphic dragged past the top or left side is pulled back to 0 before
                        // its values are stored, so no negative coordinate is written.
                        if (((clsGrafik)sender).Left < 0) ((clsGrafik)sender).Left = 0;
                        if (((clsGrafik)sender).Top < 0) ((clsGrafik)sender).Top = 0;

                        // Graphics keep their size in buttonw and buttonh, whereas tables and
                        // labels use sizew and sizeh.
                        sSQL = "UPDATE katpsqlbitm SET buttonx = " + (int)(((clsGrafik)sender).Left / dblWidthFaktor) + ", buttony = " + (int)(((clsGrafik)sender).Top / dblHeightFaktor)
                            + ", buttonw = " + (int)(((clsGrafik)sender).Width / dblWidthFaktor) + ", buttonh = " + (int)(((clsGrafik)sender).Height / dblHeightFaktor)
                            + " WHERE id = " + ((clsGrafik)sender).ID;
                    }
                    // Errors are only shown; the control keeps its new place and size on screen.
                    try
                    {
                        cmd.Parameters.Clear();
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                    }
                    catch (PsqlException psqle)
                    {
                        help.log.Show_MessageBox(enumTabellen.unused, psqle.Message + " \n" + psqle.StackTrace, MessageBoxButtons.OK);
                    }
                    catch (Exception ex)
                    {
                        help.log.Show_MessageBox(enumTabellen.unused, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                    }
                }
            }
        }

        #endregion

    }
}
