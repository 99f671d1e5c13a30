/*
 * Builds a snap grid of 1-pixel labels over the table-plan panel and handles the plan form's
 * buttons, table-number entry and closing. VerschiebenRasterZeichnen fills two lists with
 * horizontal and vertical grid lines, rebuilding them only when the panel size changed, and
 * VerschiebenRasterLoeschen disposes them. The grid labels pass left-button mouse events on to the
 * table panel's handlers in the edit modes, so a drag keeps working when the pointer is over a
 * line. VerschiebenRasterfarbeUndAndocken moves a dragged control, keeps it inside the panel,
 * snaps the edge picked by the red docking button to the grid, marks the touching lines red and
 * places a coordinate label. Buttons store a value in returnValue and close the form, and
 * FormClosing first switches off any open modes and remembers the current room as a code in
 * iLetzterRaum.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using BtLib;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using kahelp;
using Pervasive.Data.SqlClient;

namespace Tischplan
{
    public partial class formTischplan : Form
    {
        #region Menu

        /// <summary>
        /// Builds the grid lines into ListLabelRasterHor and ListLabelRasterVert together with the
        /// coordinate label and the mouse-move panel. The labels are only created and stored in the
        /// lists here. The method is meant to be called repeatedly and does real work only on the
        /// first call or after the panel size changed.
        /// </summary>
        private void VerschiebenRasterZeichnen()
        {
            // A null list means the first call, so the lists and the three grid colours are set up
            // once here.
            if (ListLabelRasterHor == null)
            {
                ListLabelRasterHor = new List<Label>();
                ListLabelRasterVert = new List<Label>();

                colorRasterDunkel = Color.DimGray;
                colorRasterHell = Color.LightGray;
                colorRasterRot = Color.Red;
            }
            else
            {
                // The grid is built and the panel has the size it was built for, so the existing
                // labels are kept and nothing is recreated.
                if (ListLabelRasterHor.Count > 0 && sizePanelLeft.Width == sizeRasterCompare.Width && sizePanelLeft.Height == sizeRasterCompare.Height)
                {
                    return;
                }
                else
                {
                    // The panel size changed, so the old labels are disposed and the lists cleared
                    // before the grid is rebuilt for the new size.
                    VerschiebenRasterLoeschen();
                }
            }

            // Stores the size this grid is built for, so the check above can skip the next call if
            // the panel stays the same.
            sizeRasterCompare.Width = sizePanelLeft.Width;
            sizeRasterCompare.Height = sizePanelLeft.Height;

            // Label that shows position or size next to the control being moved. It starts hidden,
            // is positioned by VerschiebenRasterfarbeUndAndocken and is disposed by
            // VerschiebenRasterLoeschen.
            lblTischZeichnenVerschieben = new Label();
            lblTischZeichnenVerschieben.AutoSize = true;
            lblTischZeichnenVerschieben.BackColor = SystemColors.Info;
            lblTischZeichnenVerschieben.Visible = false;

            panelTischPanelMouseMove = new Panel();
            panelTischPanelMouseMove.Visible = false;
            panelTischPanelMouseMove.BackColor = Color.Transparent;
            panelTischPanelMouseMove.BorderStyle = BorderStyle.FixedSingle;

            // One horizontal line at each multiple of iTischAndockenRaster up to and including the
            // panel height. The step must be positive for the loop to advance. Example: step 10
            // and height 35 give lines at Top 10, 20 and 30.
            for (Int32 i = iTischAndockenRaster; i <= sizePanelLeft.Height; i += iTischAndockenRaster)
            {
                Label lblRaster = new Label();
                lblRaster.AutoSize = false;
                lblRaster.Text = string.Empty;
                lblRaster.Width = sizePanelLeft.Width;
                lblRaster.Height = 1;
                lblRaster.Left = 0;
                lblRaster.Top = i;

                lblRaster.MouseDown += new MouseEventHandler(LabelRaster_MouseDown);
                lblRaster.MouseMove += new MouseEventHandler(LabelRaster_MouseMove);
                lblRaster.MouseUp += new MouseEventHandler(LabelRaster_MouseUp);

                // Lines alternate dark and light by their index. With step 10, Top 20 is index 2
                // and dark, while Top 10 and 30 are light. The word Dunkel or Hell in the name is
                // read back later to restore the colour after a red highlight.
                if ((i / iTischAndockenRaster) % 2 == 0)
                {
                    lblRaster.Name = "lblRasterHorDunkel_" + i;
                    lblRaster.BackColor = colorRasterDunkel;
                }
                else
                {
                    lblRaster.Name = "lblRasterHorHell_" + i;
                    lblRaster.BackColor = colorRasterHell;
                }

                ListLabelRasterHor.Add(lblRaster);
            }

            // The vertical lines follow the same pattern along the width. Their names start with
            // lblRasterVert, which the highlight loop in VerschiebenRasterfarbeUndAndocken uses to
            // tell them apart from horizontal lines.
            for (Int32 j = iTischAndockenRaster; j <= sizePanelLeft.Width; j += iTischAndockenRaster)
            {
                Label lblRaster = new Label();
                lblRaster.AutoSize = false;
                lblRaster.Text = string.Empty;
                lblRaster.Width = 1;
                lblRaster.Height = sizePanelLeft.Height;
                lblRaster.Left = j;
                lblRaster.Top = 0;

                lblRaster.MouseDown += new MouseEventHandler(LabelRaster_MouseDown);
                lblRaster.MouseMove += new MouseEventHandler(LabelRaster_MouseMove);
                lblRaster.MouseUp += new MouseEventHandler(LabelRaster_MouseUp);

                if ((j / iTischAndockenRaster) % 2 == 0)
                {
                    lblRaster.Name = "lblRasterVertDunkel_" + j;
                    lblRaster.BackColor = colorRasterDunkel;
                }
                else
                {
                    lblRaster.Name = "lblRasterVertHell_" + j;
                    lblRaster.BackColor = colorRasterHell;
                }

                ListLabelRasterVert.Add(lblRaster);
            }
        }

        /// <summary>
        /// Disposes everything VerschiebenRasterZeichnen created and clears both lists, so the next
        /// call to VerschiebenRasterZeichnen sees Count 0 and rebuilds.
        /// </summary>
        private void VerschiebenRasterLoeschen()
        {
            // The lists are null only before the first build, and in that case there is nothing to
            // dispose.
            if (ListLabelRasterHor == null) return;

            lblTischZeichnenVerschieben.Dispose();
            panelTischPanelMouseMove.Dispose();

            foreach (Label lbl in ListLabelRasterVert)
            {
                lbl.Dispose();
            }
            foreach (Label lbl in ListLabelRasterHor)
            {
                lbl.Dispose();
            }

            ListLabelRasterHor.Clear();
            ListLabelRasterVert.Clear();
        }

        /// <summary>
        /// The grid lines lie over the table panel and would swallow clicks. This handler turns a
        /// left press on a line into a press on the line's parent panel, but only while a table or
        /// label is being created or edited.
        /// </summary>
        private void LabelRaster_MouseDown(object sender, MouseEventArgs e)
        {
            if (!(TischMenuStatus == enumTischMenuStatus.TischAnlegen
                  || TischMenuStatus == enumTischMenuStatus.LabelAnlegen
                  || TischMenuStatus == enumTischMenuStatus.TischLabelBearbeiten))
            {
                return;
            }

            if (e.Button == MouseButtons.Left)
            {
                // Converts the label-local point to parent coordinates by adding the label's
                // location. Example: a vertical line at Left 40 clicked at (0, 125) becomes (40,
                // 125) on the panel.
                TischPanel_MouseDown(((Label)sender).Parent, new MouseEventArgs(MouseButtons.Left, 1, ((Label)sender).Location.X + e.X, ((Label)sender).Location.Y + e.Y, 0));
            }
        }

        /// <summary>
        /// Forwards a drag across a grid line to TischPanel_MouseMove, with the same mode check and
        /// coordinate shift as the MouseDown handler, so the move does not stall while the pointer
        /// is over a line.
        /// </summary>
        private void LabelRaster_MouseMove(object sender, MouseEventArgs e)
        {
            if (!(TischMenuStatus == enumTischMenuStatus.TischAnlegen
                  || TischMenuStatus == enumTischMenuStatus.LabelAnlegen
                  || TischMenuStatus == enumTischMenuStatus.TischLabelBearbeiten))
            {
                return;
            }

            if (e.Button == MouseButtons.Left)
            {
                TischPanel_MouseMove(((Label)sender).Parent, new MouseEventArgs(MouseButtons.Left, 1, ((Label)sender).Location.X + e.X, ((Label)sender).Location.Y + e.Y, 0));
            }
        }

        /// <summary>
        /// Ends the drag on the panel when the button is released over a grid line, using the same
        /// translation to parent coordinates.
        /// </summary>
        private void LabelRaster_MouseUp(object sender, MouseEventArgs e)
        {
            if (!(TischMenuStatus == enumTischMenuStatus.TischAnlegen
                  || TischMenuStatus == enumTischMenuStatus.LabelAnlegen
                  || TischMenuStatus == enumTischMenuStatus.TischLabelBearbeiten))
            {
                return;
            }
            
            if (e.Button == MouseButtons.Left)
            {
                TischPanel_MouseUp(((Label)sender).Parent, new MouseEventArgs(MouseButtons.Left, 1, ((Label)sender).Location.X + e.X, ((Label)sender).Location.Y + e.Y, 0));
            }
        }

        /// <summary>
        /// Greys every control in panelAndocken and colours the clicked one red. The red back
        /// colour is the stored choice of docking corner that VerschiebenRasterfarbeUndAndocken
        /// reads.
        /// </summary>
        private void btnAndocken_Click(object sender, EventArgs e)
        {
            foreach (Control ctrl in panelAndocken.Controls)
            {
                ctrl.BackColor = Color.DarkGray;
                ((Button)sender).BackColor = Color.Red;
            }
        }

        /// <summary>
        /// Places ctrl during a drag by the offset location minus locMouseDownRel, then recolours
        /// the grid lines and updates the coordinate label. When NurRasterfarbe is true the control
        /// is not moved and only the grid colours and the label are refreshed. LabelLocationAndSize
        /// chooses whether the label also shows the size.
        /// </summary>
        private void VerschiebenRasterfarbeUndAndocken(Boolean NurRasterfarbe, Boolean LabelLocationAndSize, Control ctrl, Point location)
        {
            if (NurRasterfarbe)
            {
            }
            else
            {
                // Clamps the control horizontally first: a left edge below 0 becomes 0, and a
                // right edge past the panel is pulled back to the panel width. Because of this,
                // the modulo steps below only ever see new positions of 0 or more.
                if (ctrl.Left + location.X - locMouseDownRel.X < 0)
                {
                    ctrl.Left = 0;
                }
                else if (ctrl.Left + location.X - locMouseDownRel.X > sizePanelLeft.Width - ctrl.Width)
                {
                    ctrl.Left = sizePanelLeft.Width - ctrl.Width;
                }
                else
                {
                    // With the top-left or bottom-left button red, the left edge snaps to the
                    // grid. Otherwise the right edge snaps.
                    if (btnAndockenLO.BackColor == Color.Red || btnAndockenLU.BackColor == Color.Red)
                    {
                        // Distance of the new left edge past the last grid line.
                        iTischAndocken = (ctrl.Left + location.X - locMouseDownRel.X) % iTischAndockenRaster;

                        // The control moves only when this distance lies between
                        // iTischAndockenBeiPx and the raster step minus iTischAndockenBeiPx.
                        // Otherwise it stays where it is, so it clings to a line until it is
                        // dragged at least iTischAndockenBeiPx away.
                        if (iTischAndocken >= iTischAndockenBeiPx &&
                            iTischAndocken <= iTischAndockenRaster - iTischAndockenBeiPx)
                        {
                            // At the band edges the control snaps onto a line. Example with step
                            // 20 and BeiPx 3: a new left of 63 gives remainder 3 and offset -3,
                            // ending at 60. A new left of 77 gives remainder 17 and offset +3,
                            // ending at 80. A new left of 70 gives remainder 10 and moves freely
                            // to 70.
                            if (iTischAndocken == iTischAndockenBeiPx)
                            {
                                iTischAndocken = iTischAndockenBeiPx * -1;
                            }
                            else if (iTischAndocken == iTischAndockenRaster - iTischAndockenBeiPx)
                            {
                                iTischAndocken = iTischAndockenBeiPx;
                            }
                            else
                            {
                                iTischAndocken = 0;
                            }

                            ctrl.Left += location.X - locMouseDownRel.X + iTischAndocken;
                        }
                    }
                    else
                    {
                        // Distance from the new right edge up to the next grid line, in the range
                        // 1 to the step size. A right edge that lies exactly on a line gives the
                        // full step, which is outside the band unless BeiPx is 0.
                        iTischAndocken = iTischAndockenRaster - (ctrl.Left + ctrl.Width + location.X - locMouseDownRel.X) % iTischAndockenRaster;

                        if (iTischAndocken >= iTischAndockenBeiPx && iTischAndocken <= iTischAndockenRaster - iTischAndockenBeiPx)
                        {
                            // If the distance equals BeiPx, the offset stays +BeiPx, so the right
                            // edge moves up to the line. Example with step 20 and BeiPx 3: a right
                            // edge of 97 gives 3 and ends at 100, and a right edge of 83 gives 17,
                            // offset -3, and ends at 80.
                            if (iTischAndocken != iTischAndockenBeiPx)
                            {
                                if (iTischAndocken == iTischAndockenRaster - iTischAndockenBeiPx)
                                {
                                    iTischAndocken = iTischAndockenBeiPx * -1;
                                }
                                else
                                {
                                    iTischAndocken = 0;
                                }
                            }

                            ctrl.Left += location.X - locMouseDownRel.X + iTischAndocken;
                        }
                    }
                }


                // The vertical axis works the same way. The control is clamped to the panel height
                // first, and then its top or bottom edge snaps to the grid.
                if (ctrl.Top + location.Y - locMouseDownRel.Y < 0)
                {
                    ctrl.Top = 0;
                }
                else if (ctrl.Top + location.Y - locMouseDownRel.Y > sizePanelLeft.Height - ctrl.Height)
                {
                    ctrl.Top = sizePanelLeft.Height - ctrl.Height;
                }
                else
                {
                    // With the top-left or top-right button red, the top edge snaps. With any
                    // other choice, the bottom edge snaps.
                    if (btnAndockenLO.BackColor == Color.Red || btnAndockenRO.BackColor == Color.Red)
                    {
                        iTischAndocken = (ctrl.Top + location.Y - locMouseDownRel.Y) % iTischAndockenRaster;

                        if (iTischAndocken >= iTischAndockenBeiPx &&
                            iTischAndocken <= iTischAndockenRaster - iTischAndockenBeiPx)
                        {
                            if (iTischAndocken == iTischAndockenBeiPx)
                            {
                                iTischAndocken = iTischAndockenBeiPx * -1;
                            }
                            else if (iTischAndocken == iTischAndockenRaster - iTischAndockenBeiPx)
                            {
                                iTischAndocken = iTischAndockenBeiPx;
                            }
                            else
                            {
                                iTischAndocken = 0;
                            }

                            ctrl.Top += location.Y - locMouseDownRel.Y + iTischAndocken;
                        }
                    }
                    else
                    {
                        // Distance from the new bottom edge down to the next horizontal grid line.
                        // The band check and the ±BeiPx offsets match the right-edge case above.
                        iTischAndocken = iTischAndockenRaster - (ctrl.Top + ctrl.Height + location.Y - locMouseDownRel.Y) % iTischAndockenRaster;

                        if (iTischAndocken >= iTischAndockenBeiPx && iTischAndocken <= iTischAndockenRaster - iTischAndockenBeiPx)
                        {
                            if (iTischAndocken != iTischAndockenBeiPx)
                            {
                                if (iTischAndocken == iTischAndockenRaster - iTischAndockenBeiPx)
                                {
                                    iTischAndocken = iTischAndockenBeiPx * -1;
                                }
                                else
                                {
                                    iTischAndocken = 0;
                                }
                            }

                            ctrl.Top += location.Y - locMouseDownRel.Y + iTischAndocken;
                        }
                    }
                }
            }

            // Checks all controls on the current room's table panel. Only controls whose names
            // carry the grid prefixes are recoloured.
            foreach (Control ctrlPanelRaster in RaumAktuell.TischPanel.Controls)
            {
                if (ctrlPanelRaster.Name.StartsWith("lblRasterVert"))
                {
                    // A vertical line turns red when it lies exactly on the control's left or
                    // right edge. Any other vertical line goes back to the dark or light colour
                    // stored in its name.
                    if (ctrlPanelRaster.Left == ctrl.Left || ctrlPanelRaster.Left == ctrl.Left + ctrl.Width)
                    {
                        ctrlPanelRaster.BackColor = colorRasterRot;
                    }
                    else
                    {
                        if (ctrlPanelRaster.Name.Contains("Dunkel"))
                            ctrlPanelRaster.BackColor = colorRasterDunkel;
                        else
                            ctrlPanelRaster.BackColor = colorRasterHell;
                    }
                }

                if (ctrlPanelRaster.Name.StartsWith("lblRasterHor"))
                {
                    // Horizontal lines turn red when they lie on the control's top or bottom edge.
                    if (ctrlPanelRaster.Top == ctrl.Top || ctrlPanelRaster.Top == ctrl.Top + ctrl.Height)
                    {
                        ctrlPanelRaster.BackColor = colorRasterRot;
                    }
                    else
                    {
                        if (ctrlPanelRaster.Name.Contains("Dunkel"))
                            ctrlPanelRaster.BackColor = colorRasterDunkel;
                        else
                            ctrlPanelRaster.BackColor = colorRasterHell;
                    }
                }
            }

            // The coordinate label starts at the control's left edge. If it would run past the
            // panel's right side, it is aligned to the control's right edge.
            if (ctrl.Left + lblTischZeichnenVerschieben.Width > sizePanelLeft.Width) lblTischZeichnenVerschieben.Left = ctrl.Right - lblTischZeichnenVerschieben.Width;
            else lblTischZeichnenVerschieben.Left = ctrl.Left;
            // The label sits above the control unless there is not enough room above, in which
            // case it goes just below the control.
            if (ctrl.Top < lblTischZeichnenVerschieben.Height) lblTischZeichnenVerschieben.Top = ctrl.Top + ctrl.Height;
            else lblTischZeichnenVerschieben.Top = ctrl.Top - lblTischZeichnenVerschieben.Height;

            // Example: a control at (40, 60) of size 120 by 80 shows "Loc: 40, 60   Size: 120,
            // 80", or just "40, 60" when the size is not wanted.
            if (LabelLocationAndSize) lblTischZeichnenVerschieben.Text = "Loc: " + ctrl.Left + ", " + ctrl.Top + "   Size: " + ctrl.Width + ", " + ctrl.Height;
            else lblTischZeichnenVerschieben.Text = ctrl.Left + ", " + ctrl.Top;
        }
        #endregion

        #region Buttons

        /// <summary>
        /// Switches between the normal table panel and the panel of merged tables. The orange back
        /// colour of btnTischZusammen is read as the "merged view active" state.
        /// </summary>
        private void btnTischZusammen_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            // Only real rooms have a merged view. For the other room types the button just returns
            // focus to the table-number box.
            if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum)
            {
                xtbTischNr.Focus();
                xtbTischNr.SelectAll();
            }
            else
            {
                if (btnTischZusammen.BackColor == Color.Orange)
                {
                    ButtonBorderColorAktiv(false, ((Button)sender).Parent, (Button)sender);
                    RaumAktuell.TischPanel.BringToFront();
                    btnLetzteBon.Visible = true;
                }
                else
                {
                    // Moving mode is switched off first by calling its own click handler, so the
                    // merged view never opens while tables can be dragged.
                    if (bVerschieben) btnVerschieben_Click(btnVerschieben, new EventArgs());

                    ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);
                    RaumAktuell.TischPanelZusammengelegt.BringToFront();
                    btnLetzteBon.Visible = false;
                }

                xtbTischNr.Focus();
                xtbTischNr.SelectAll();
            }
        }

        /// <summary>
        /// On-screen keypad: "C" clears the table number, and any other key types its text into the
        /// number box.
        /// </summary>
        private void btnZiffernblock_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            if (((Button)sender).Text == "C")
            {
                xtbTischNr.Text = string.Empty;
                xtbTischNr.FormateXTextBox();
                xtbTischNr.Focus();
                xtbTischNr.SelectAll();
            }
            else
            {
                // SendKeys sends to the control that has focus, so the box must be focused first.
                // The typed text replaces any selected text, because the box keeps its content
                // selected.
                xtbTischNr.Focus();
                SendKeys.Send(((Button)sender).Text);
            }
        }

        /// <summary>
        /// Accepts the typed table number. A value of 1 or more is stored in dblTischNr and closes
        /// the form with TischOeffnen. Example: "12" opens table 12, and "0" clears the box and
        /// keeps the form open.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            try
            {
                xtbTischNr.FormateXTextBox();

                if (Double.Parse(xtbTischNr.Text) < 1)
                {
                    xtbTischNr.Text = string.Empty;
                    xtbTischNr.FormateXTextBox();
                    xtbTischNr.Focus();
                    xtbTischNr.SelectAll();
                    return;
                }
                else
                {
                    dblTischNr = Double.Parse(xtbTischNr.Text);
                    returnValue = enumReturnValue.TischOeffnen;
                    this.Close();
                }

            }
            catch (System.Exception ex)
            {
                // Text that cannot be parsed lands here: the error is logged and shown, and the
                // box is cleared for a new entry.
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tische_gruppieren_4, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
                xtbTischNr.Text = string.Empty;
                xtbTischNr.FormateXTextBox();
                xtbTischNr.Focus();
                xtbTischNr.SelectAll();
            }
        }

        /// <summary>
        /// Return acts like the OK button, and Escape closes the form as a logout.
        /// </summary>
        private void xtbTischNr_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)       // Return
            {
                btnOK_Click(btnOK, new EventArgs());
            }
            else if (e.KeyCode == Keys.Escape)  // Escape
            {
                returnValue = enumReturnValue.Abmeldung;
                this.Close();
            }
        }

        private void btnLock_Click(object sender, EventArgs e)
        {
            returnValue = enumReturnValue.Lock;
            this.Close();
        }
        #endregion

        /// <summary>
        /// Logging out clears dblTischNr to 0 so no table number is passed back together with
        /// Abmeldung.
        /// </summary>
        private void btnAbmelden_Click(object sender, EventArgs e)
        {
            dblTischNr = 0;
            returnValue = enumReturnValue.Abmeldung;
            this.Close();
        }

        /// <summary>
        /// Resets every mode that might still be open by calling the same handlers that switch it
        /// off, so the form closes in its neutral state.
        /// </summary>
        private void formTischplan_FormClosing(object sender, FormClosingEventArgs e)
        {
            this.bIsOpen = false;

            if (bResInfo) btnResInfo_Click(btnResInfo, new EventArgs());

            // An orange move button means moving mode is still on, so the click handler is called
            // once to end it.
            if (btnVerschieben.BackColor == Color.Orange) btnVerschieben_Click(btnVerschieben, new EventArgs());

            if (uGroupBoxRaum != null && uGroupBoxRaum.Visible)
            {
                btnRaumBeenden_Click(btnRaumBeenden, new EventArgs());
            }
            if (uGroupBoxTisch != null && uGroupBoxTisch.Visible)
            {
                btnTischMenuBeenden_Click(btnTischMenuBeenden, new EventArgs());
            }
            if (uGroupBoxGrafik != null && uGroupBoxGrafik.Visible)
            {
                btnGrafikMenuBeenden_Click(btnGrafikMenuBeenden, new EventArgs());
            }

            bErsterAufruf = false;
            // Stores the current view as one number: a real room by its RaumNr, and the other view
            // types by their list index plus 70, 80 or 90. Example: the second guest-room view
            // (index 1) is stored as 81.
            switch (RaumAktuell.Raumart)
            {
                case clsRaum.RaumArt.Raum:
                    iLetzterRaum = RaumAktuell.RaumNr;
                    break;
                case clsRaum.RaumArt.BelegteTische:
                    iLetzterRaum = ListBelTischeRaeume.IndexOf(RaumAktuell) + 70;
                    break;
                case clsRaum.RaumArt.Zimmer:
                    iLetzterRaum = ListZimmerRaeume.IndexOf(RaumAktuell) + 80;
                    break;
                case clsRaum.RaumArt.Gaeste:
                    iLetzterRaum = ListGaesteRaeume.IndexOf(RaumAktuell) + 90;
                    break;
                default:
                    break;
            }

            ButtonBorderColorAktiv(false, btnTischZusammen.Parent, btnTischZusammen);

            if (ultraGridLetzteBon != null && ultraGridLetzteBon.Visible) LetzteBonHide();

                timerZeit.Stop();
        }

        #region TISCH-Eingabe
        /// <summary>
        /// Selects all text only when focus arrives without a mouse button held, as with Tab. With
        /// a mouse click, the click itself would reset the selection, so MouseUp handles that case.
        /// </summary>
        private void textBox_Enter(object sender, EventArgs e)
        {
            if (System.Windows.Forms.Control.MouseButtons == System.Windows.Forms.MouseButtons.None) // wenn noch keine Taste gedrückt,
            {
                ((TextBox)sender).SelectAll();
                bAlreadyFocused = true;
            }
        }

        private void textBox_Leave(object sender, EventArgs e)
        {
            bAlreadyFocused = false;
        }

        /// <summary>
        /// On the first click into a box, selects all text unless the user dragged a selection.
        /// After that the flag is set, so later clicks can place the caret normally until the box
        /// loses focus.
        /// </summary>
        private void textBox_MouseUp(object sender, MouseEventArgs e)
        {
            if (!bAlreadyFocused && ((TextBox)sender).SelectionLength == 0)
            {
                ((TextBox)sender).SelectAll();  
                bAlreadyFocused = true;
            }
        }

        private void textBox_KeyUp(object sender, KeyEventArgs e)
        {
            // Paging keys select the whole text again, so the next typed input replaces it.
            if (e.KeyCode == Keys.PageUp || e.KeyCode == Keys.PageDown)   // Bild auf / Bild ab
            {
                ((TextBox)sender).SelectAll();
            }
        }
        #endregion

        #region Vom Designer generiert

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer's component container only during an explicit Dispose, then
            // lets the base form release its own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

    }
}
