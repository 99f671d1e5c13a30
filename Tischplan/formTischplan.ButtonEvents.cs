/*
 * Holds the table-plan form's button and mode handlers. Most buttons set `returnValue` (plus
 * `dblTischNr` where a table is involved) and call `Close`, so the caller reads the chosen action
 * once the form is gone. Other handlers toggle in-place modes by checking a button's own text or
 * colour: reservation info, the recent-orders grid and move mode. Move mode holds a table-plan
 * lock, shows a snap raster and fades it out with a timer. `Tischueberlappung` and
 * `OverlappingControlsHierarchy` serve table dragging: they detect overlaps, offer merging and
 * restore the stacking order. Nearly every handler first stamps `dtInput` with the current time
 * and ends by refocusing `xtbTischNr`.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using kahelp;
using kalog;
using kalock;
using Ordercard;
using NFCReader;
using Infragistics.Win.UltraWinGrid;
using Pervasive.Data.SqlClient;

namespace Tischplan
{
    public partial class formTischplan : Form
    {
        #region Ueberpruefungen

        /// <summary>
        /// Returns true only when the dragged table overlaps another numbered, non-additional
        /// table. In that case the user has already been asked to merge, and the table was either
        /// merged or sent back. Overlaps with tables whose number is 0 or less are ignored, and
        /// scanning goes on. Additional elements never count as overlapping.
        /// </summary>
        private bool Tischueberlappung(clsTischButton tisch)
        {
            if (tisch.Zusatzelement)
                return false;

            // Region is relative to the control, so it is cloned and shifted by the location into
            // panel coordinates. Cloning keeps the control's own region unchanged.
            Region tischregion = tisch.Region.Clone();
            tischregion.Translate(tisch.Location.X, tisch.Location.Y);

            // Exists only to supply a Graphics object for `Region.IsEmpty`; it is never shown.
            Button btn = new Button();
            foreach (Control c in RaumAktuell.TischPanel.Controls)
            {
                if (!(c is clsTischButton))
                    continue;
                else
                {
                    if (c == tisch)
                        continue;

                    if (((clsTischButton)c).Zusatzelement)
                        continue;

                    Region thisregion = ((clsTischButton)c).Region.Clone();
                    thisregion.Translate(c.Location.X, c.Location.Y);

                    // Intersect mutates `thisregion` in place, which is why a fresh clone is made
                    // for every candidate.
                    thisregion.Intersect(tischregion);
                    btn.Region = thisregion;
                    if (!thisregion.IsEmpty(btn.CreateGraphics()))
                    {
                        // Only the first overlapping pair in which both tables have a positive
                        // number triggers the prompt; the method returns right after it.
                        if (((clsTischButton)c).TischNr > 0 && tisch.TischNr > 0)
                        {
                           DialogResult dialogresTischzusampen = help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, "Wollen Sie diese Tische zusammenlegen?", MessageBoxButtons.YesNo);
                           if (dialogresTischzusampen == DialogResult.Yes)
                           {
                               try
                               {
                                   cmd.Parameters.Clear();
                                   // Merging hides the dragged table's row (`sichtbar = 0`) rather
                                   // than deleting it. Its control then moves into the
                                   // merged-tables panel and gets flagged `Zusammengelegt`.
                                   sSQL = "UPDATE katpsqltipl SET sichtbar = 0 WHERE id = ?";
                                   cmd.CommandText = sSQL;
                                   cmd.Parameters.Add(new PsqlParameter("id", tisch.ID));
                                   cmd.ExecuteNonQuery();

                                   tisch.Parent = RaumAktuell.TischPanelZusammengelegt;
                                   // Puts the dragged control back at its mouse-down position even
                                   // after a successful merge.
                                   ctrlAktuell.Location = locMouseDownAbs;
                                   tisch.Zusammengelegt = true;
                               }
                               catch (PsqlException psE)
                               {
                                   help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, psE.Message + " \n" + psE.StackTrace, MessageBoxButtons.OK);
                                   // On any failure the dragged control snaps back to its
                                   // mouse-down position, so nothing changes visually.
                                   ctrlAktuell.Location = locMouseDownAbs;
                               }
                               catch (Exception e)
                               {
                                   help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, e.Message + " \n" + e.StackTrace, MessageBoxButtons.OK);
                                   ctrlAktuell.Location = locMouseDownAbs;
                               }
                           }
                           else
                               ctrlAktuell.Location = locMouseDownAbs;
                            // Returns true whether the user answered yes or no, so the caller
                            // knows the overlap was handled.
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Each `BringToFront` puts a control on top, so the call order sets the layering for the
        /// current room. Graphics end up lowest, then labels, then additional elements, and normal
        /// tables end up topmost.
        /// </summary>
        private void OverlappingControlsHierarchy()
        {
            foreach (clsGrafik gr in ListGrafik)
            {
                if (gr.Raum == RaumAktuell)
                    gr.BringToFront();
            }
            foreach (clsLabel lbl in ListLabels)
            {
                if (lbl.Raum == RaumAktuell)
                    lbl.BringToFront();
            }
            foreach (clsTischButton tisch in ListTische)
            {
                if (tisch.Raum == RaumAktuell && tisch.Zusatzelement == true)
                    tisch.BringToFront();
            }
            foreach (clsTischButton tisch in ListTische)
            {
                if (tisch.Raum == RaumAktuell && tisch.Zusatzelement == false)
                    tisch.BringToFront();
            }
        }

        #endregion




        #region Button-Events

        /// <summary>
        /// Leaves the form asking the caller to open reservations; `dblTischNr` is cleared because
        /// no table applies.
        /// </summary>
        private void btnReservierung_Click(object sender, EventArgs e)
        {
            dblTischNr = 0;
            returnValue = enumReturnValue.Reservierung;
            Close();
        }

        /// <summary>
        /// Toggles reservation-info mode. The Help cursor and the red-on-white button mark it as
        /// active, and the date picker is shown only while it is on.
        /// </summary>
        private void btnResInfo_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            if (bResInfo)
            {
                bResInfo = false;
                Cursor = Cursors.Default;
                ((Button)sender).BackColor = Color.LightSteelBlue;
                ((Button)sender).ForeColor = Color.Black;
                dtPickerRes.Visible = false;
                dtPickerRes.Value = DateTime.Today;
            }
            else
            {
                bResInfo = true;
                Cursor = Cursors.Help;
                ((Button)sender).BackColor = Color.White;
                ((Button)sender).ForeColor = Color.Red;
                // `bRefreshRes` is dropped while the date is reset, so `dtPickerRes_ValueChanged`
                // skips `RefreshReservierungen` for this programmatic change.
                bRefreshRes = false;
                dtPickerRes.Value = DateTime.Today;
                bRefreshRes = true;
                dtPickerRes.Visible = true;
            }
            xtbTischNr.Focus();
            xtbTischNr.SelectAll();
        }

        private void btnResSchnell_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
        }

        /// <summary>
        /// Reloads reservations for the picked date, except while `bRefreshRes` is false during the
        /// programmatic reset in `btnResInfo_Click`.
        /// </summary>
        private void dtPickerRes_ValueChanged(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (bRefreshRes)
                RefreshReservierungen();
        }

        private void btnFunktionen_Click(object sender, EventArgs e)
        {
            dblTischNr = 0;
            returnValue = enumReturnValue.Funktionen;
            Close();
        }

        /// <summary>
        /// Uses the typed table number for the correction action. Text that does not parse as a
        /// double keeps the form open and reselects the input, so the user can retype.
        /// </summary>
        private void btnReKorr_Click(object sender, EventArgs e)
        {
            double dblEingabe;
            if (!double.TryParse(xtbTischNr.Text, out dblEingabe))
            {
                xtbTischNr.Focus();
                xtbTischNr.SelectAll();
                return;
            }
            dblTischNr = dblEingabe;
            returnValue = enumReturnValue.ReKorr;
            Close();
        }

        private void btnKartei_Click(object sender, EventArgs e)
        {
            dblTischNr = 0;
            returnValue = enumReturnValue.Kartei;
            Close();
        }

        private void btnZimmer_Click(object sender, EventArgs e)
        {
            dblTischNr = 0;
            returnValue = enumReturnValue.Zimmer;
            Close();
        }

        /// <summary>
        /// `frmTischname` is created once and reused on later clicks. The dialog result picks one
        /// of three paths: cancel does nothing, OK stores the name, and OK with table search finds
        /// a free table and opens it.
        /// </summary>
        private void btnName_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            if (frmTischname == null)
                frmTischname = new formTischname();

            frmTischname.ShowDialog();
            dtInput = DateTime.Now;

            try
            {

                if (frmTischname.ReturnValue == formTischname.enumReturnValue.Abbrechen)
                    return;

                if (frmTischname.ReturnValue == formTischname.enumReturnValue.OK)
                {
                    sTischname = frmTischname.Tischname;
                    return;
                }

                if (frmTischname.ReturnValue == formTischname.enumReturnValue.OK_Tischsuche)
                {
                    sTischname = frmTischname.Tischname;

                    // Looks up a free table number starting at `i64TischsucheAbNr` for the current
                    // operator. A result of 0 means none is free and the form stays open.
                    dblTischNr = help.TischplanFreieTischNr(iBedNr, iCommisBedNr, bBedUebung, i64TischsucheAbNr, bJederAufJedenTisch);
                    if (dblTischNr == 0)
                    {
                        help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, "Kein freier Tisch verfügbar", MessageBoxButtons.OK);
                        return;
                    }
                    
                    returnValue = enumReturnValue.TischOeffnen;
                    Close();
                    return;
                }
            }
            catch{}
            finally
            {
                xtbTischNr.Focus();
                xtbTischNr.SelectAll();
            }
        }

        /// <summary>
        /// Supports two card readers. Ordercard mode uses a modal dialog and closes on an OK
        /// result. Galvonia NFC mode opens a reader dialog and waits for
        /// `formGalvoniaNFC_GetCardnumberEvent` to deliver the number.
        /// </summary>
        private void btnOrdercard_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            if (bOrdercardAktiv)
            {
                formOrdercard = new frmOrdercard(iOrdercardCOM.ToString(), iOrdercardBaud);
                if (formOrdercard.ShowDialog() == DialogResult.OK)
                {
                    // Leading zeros are stripped from the numeric card ID, e.g. 000123 becomes
                    // "123".
                    sOrdercardID = formOrdercard.OrderCardIDNum.ToString().TrimStart(new char[] { '0' });
                    returnValue = enumReturnValue.Ordercard;
                    xtbTischNr.Text = string.Empty;
                    xtbTischNr.FormateXTextBox();
                    xtbTischNr.Focus();
                    xtbTischNr.SelectAll();
                    Close();
                }
                // The reader dialog is dropped after each use, so the next click builds a new one
                // with the current port and baud settings.
                formOrdercard = null;
            }
            else if (bGalvoniaNFC_Aktiv)
            {
                formGalvoniaNFC = new NFCReader.NFCReader(iOrdercardCOM.ToString());
                formGalvoniaNFC.GetCardnumberEvent+=new EventHandler<NFCReader.NFCReader.CustomEventArgs>(formGalvoniaNFC_GetCardnumberEvent);
                formGalvoniaNFC.ShowDialog();
            }
        }

        /// <summary>
        /// Can be called from a non-UI thread. `Invoke` re-enters this method on the UI thread
        /// through the `_setText` delegate, and only there is the card ID stored and the form
        /// closed.
        /// </summary>
        private void SetText(string text)
        {
            if (this.InvokeRequired)
            {
                this.Invoke(_setText, new object[] { text });
                return;
            }
            else
            {
                sOrdercardID = text;
                returnValue = enumReturnValue.Ordercard;
                Close();
            }
        }
        
        private void formGalvoniaNFC_GetCardnumberEvent(object sender, NFCReader.NFCReader.CustomEventArgs e)
        {
            // bGalvoniaNFC_Num chooses the numeric card number or the text card number.
            sOrdercardID = bGalvoniaNFC_Num ? e.lCardNumber.ToString() : e.Cardnumber;
            returnValue = enumReturnValue.Ordercard;
            // Unsubscribing with a new delegate instance still removes the handler, because
            // delegates compare equal by target and method. The serial port is closed before the
            // form closes.
            formGalvoniaNFC.GetCardnumberEvent -= new EventHandler<NFCReader.NFCReader.CustomEventArgs>(formGalvoniaNFC_GetCardnumberEvent);
            formGalvoniaNFC.CloseSerialPortNFC();
            Close();
        }
        
        /// <summary>
        /// Prints the current room as a report. It does nothing in non-room views, or while the
        /// table-merge button shows orange.
        /// </summary>
        private void btnDrucken_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum || btnTischZusammen.BackColor == Color.Orange)
                return;

            try
            {
                Bitmap bmp = new Bitmap(sizePanelLeft.Width, sizePanelLeft.Height);
                Graphics g = Graphics.FromImage(bmp);
                // Captures the screen area starting at the form's top-left corner, sized to
                // `sizePanelLeft`, into the bitmap passed to the report.
                g.CopyFromScreen(Left, Top, 0, 0, bmp.Size);
                g.Dispose();

                string sPath;
                // The report path is built by cutting `sDataPath` at its last "PSQL", e.g.
                // X:\Base\PSQL\Data becomes X:\Base\Reports\DA4_Tischplan.mrt. The search ignores
                // case. If "PSQL" is absent, `Remove(-1)` throws, and the catch below shows the
                // message.
                sPath = sDataPath.Remove((sDataPath.ToUpper().LastIndexOf("PSQL"))) + "Reports\\DA4_Tischplan.mrt";
                Stimulsoft.Report.StiReport Report = new Stimulsoft.Report.StiReport();

                DataTable dtTischplanPrint = new DataTable("Raum");
                dtTischplanPrint.Columns.Add("Bezeichnung", typeof(string));
                dtTischplanPrint.Columns.Add("Grafik", typeof(Image));
                dtTischplanPrint.Columns.Add("Lizenzname", typeof(string));

                if (!File.Exists(sPath))
                {
                    help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, "Datei nicht vorhanden: " + sPath, MessageBoxButtons.OK);
                    return;
                }
                Report.Load(sPath);
                // The report gets a single row: the room button's caption with line breaks
                // removed, the screenshot, and `help.FaName`.
                dtTischplanPrint.Rows.Add(RaumAktuell.RaumButton.Text.Replace(Environment.NewLine, ""), bmp, help.FaName);

                // Data must be registered before Render so the report binds to the "Raum" table
                // when it is built.
                Report.RegData(dtTischplanPrint);
                Report.Render(false);
                Report.Print();

                bmp.Dispose();
            }
            catch (Exception E)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, E.Message + " \n" + E.StackTrace, MessageBoxButtons.OK);
            }
        }


        /// <summary>
        /// The button's own text serves as the state. Either idle caption opens the recent-orders
        /// grid; any other text (the "Minimieren" caption set while the grid is open) closes it and
        /// refreshes the caption.
        /// </summary>
        private void btnLetzteBon_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;

            try
            {
                if (btnLetzteBon.Text.StartsWith("Bonierungen") || btnLetzteBon.Text.StartsWith("Letzte Bonierung: "))
                {
                    // A new grid is built on every opening. Its InitializeLayout handler runs once
                    // the DataSource is assigned and sets up the columns.
                    ultraGridLetzteBon = new Infragistics.Win.UltraWinGrid.UltraGrid();
                    ultraGridLetzteBon.InitializeLayout += new InitializeLayoutEventHandler(ultraGridLetzteBon_InitializeLayout);

                    tblLetzteBon = new DataTable();
                    cmd.Parameters.Clear();
                    cmd.CommandText = LetzteBonGetSQL_Command(false);
                    _da.SelectCommand = cmd;
                    _da.Fill(tblLetzteBon);

                    // With no orders the caption briefly shows "Keine Bonierungen" in red for 300
                    // ms and is then restored. `DoEvents` forces each repaint, because the UI
                    // thread is blocked during the sleep.
                    if (tblLetzteBon.Rows.Count == 0)
                    {
                        string textLetzteBon = btnLetzteBon.Text;
                        Color colorLetzteBon = btnLetzteBon.ForeColor;

                        btnLetzteBon.Text = "Keine Bonierungen";
                        btnLetzteBon.ForeColor = Color.Red;
                        Application.DoEvents();

                        Thread.Sleep(300);

                        btnLetzteBon.Text = textLetzteBon;
                        btnLetzteBon.ForeColor = colorLetzteBon;
                        Application.DoEvents();

                        xtbTischNr.Focus();
                        xtbTischNr.SelectAll();

                        return;
                    }

                    foreach (DataRow dr in tblLetzteBon.Rows)
                    {
                        // `Zeit` comes back from the query as a zero datetime placeholder; here
                        // each row gets the time parsed from its integer `pruhrz`.
                        dr["Zeit"] = help.UhrzeitParsen(dr["pruhrz"].ToString());
                    }

                    ultraGridLetzteBon.DataSource = tblLetzteBon;
                    ultraGridLetzteBon.Parent = RaumAktuell.TischPanel;
                    ultraGridLetzteBon.Width = 400;
                    ultraGridLetzteBon.Height = RaumAktuell.TischPanel.Height - 20;
                    // Docks the 400 px wide grid to the right edge of the table panel, 20 px from
                    // the top and as tall as the panel minus those 20 px.
                    ultraGridLetzteBon.Location = new Point(RaumAktuell.TischPanel.Width - ultraGridLetzteBon.Size.Width, 20);
                    ultraGridLetzteBon.Visible = true;
                    ultraGridLetzteBon.BringToFront();

                    // While the grid is shown, the right panel and every bottom control except
                    // this button are disabled, so the grid can only be closed through this
                    // button.
                    panelRight.Enabled = false;

                    foreach (Control c in panelBottom.Controls)
                    {
                        if (c != btnLetzteBon)
                            c.Enabled = false;
                    }

                    btnLetzteBon.Text = "Minimieren";
                    ButtonBorderColorAktiv(true, btnLetzteBon.Parent, btnLetzteBon);
                }
                else
                {
                    LetzteBonHide();
                    RefreshLetzteBon();
                    xtbTischNr.Focus();
                    xtbTischNr.SelectAll();
                }
            }
            catch (PsqlException psE)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, psE.Message + " \n" + psE.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception E)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, E.Message + " \n" + E.StackTrace, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Sets the button caption to the newest order of the last half hour, using the TOP 1
        /// variant of the same query. With no row, or a null quantity, it falls back to the idle
        /// caption.
        /// </summary>
        private void RefreshLetzteBon()
        {
            try
            {
                cmd.Parameters.Clear();
                cmd.CommandText = LetzteBonGetSQL_Command(true);
                _dr = cmd.ExecuteReader();

                if (!_dr.Read() || _dr.GetValue(0) == DBNull.Value)
                {
                    btnLetzteBon.Text = "Bonierungen letzte halbe Stunde";
                }
                else
                {
                    // Columns are read by position in the SELECT order: 0 quantity, 1 article, 2
                    // time, 4 table. For example, 2, "Cola", 930 and 12 give "2x Cola, 09:30 Ti.
                    // 12", because 930 is padded to "0930" and a colon is inserted after two
                    // digits.
                    btnLetzteBon.Text = "Letzte Bonierung: " + Environment.NewLine + Convert.ToDouble(_dr.GetValue(0)).ToString("#0.###") + "x " + _dr.GetValue(1) + ", " + _dr.GetValue(2).ToString().PadLeft(4, '0').Insert(2, ":") + " Ti. " + Convert.ToDouble(_dr.GetValue(4)).ToString("#0.##");
                }
                _dr.Close();
            }
            catch (PsqlException psE)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, psE.Message + " \n" + psE.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception E)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tischplan, E.Message + " \n" + E.StackTrace, MessageBoxButtons.OK);
            }
            finally
            {
                // Closes the reader even when formatting or the query threw, so the shared `cmd`
                // connection is free for the next command.
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }

        /// <summary>
        /// Builds the recent-orders query for the current cash date and operator `iBedNr`, newest
        /// first by `prsort`. When `NurLetzteZeile` is true, only the top row is returned.
        /// </summary>
        private string LetzteBonGetSQL_Command(bool NurLetzteZeile)
        {
            string SQL_Command = "SELECT " + ((NurLetzteZeile) ? "TOP 1 " : "") +
                                 "kaprbosql.prbomenge AS Menge, RTRIM(kaprbosql.prbobez) AS ArtikelBez, CAST(pruhrz AS INT) AS pruhrz, CAST(0 AS DATETIME) AS Zeit, prtinr AS Tisch FROM zenlavio LEFT JOIN (kaprbosql LEFT JOIN " + help.DB_NameEX_AR + "kaarsql ON prboarnr = arnr) ON prguid = prboguid " +
                                 "WHERE prloe = 0 AND prart = 1 AND (prboarnr <> 80000 AND prboarnr NOT BETWEEN 80100 AND 80119) " +
                                 "AND prsatzart IN (1, 7) AND prdatum = " + help.KassendatumYYMMDD + " " +
                                 "AND pruhrz >= " + DateTime.Now.AddMinutes(-30).ToString("HHmm") + " " +
                                 "AND pruhrz <= " + DateTime.Now.ToString("HHmm") + " " +
                                 "AND prke = " + iBedNr + " " +
                                 "AND prbotrans <> 'S' ORDER BY prsort DESC";
            return SQL_Command;
        }

        /// <summary>
        /// Hides the grid and re-enables the right panel and all bottom controls. If the grid was
        /// never created, nothing happens.
        /// </summary>
        private void LetzteBonHide()
        {
            if (ultraGridLetzteBon != null)
            {
                ultraGridLetzteBon.Visible = false;
                panelRight.Enabled = true;

                foreach (Control c in panelBottom.Controls)
                {
                    c.Enabled = true;
                }
                ButtonBorderColorAktiv(false, btnLetzteBon.Parent, btnLetzteBon);
            }
        }

        /// <summary>
        /// Makes the grid read-only with no row or column selection. Column indexes follow the
        /// SELECT order: quantity, article, raw time, formatted time, table.
        /// </summary>
        private void ultraGridLetzteBon_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            ultraGridLetzteBon.Font = new Font("Microsoft Sans Serif", 10);
            ultraGridLetzteBon.DisplayLayout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            ultraGridLetzteBon.DisplayLayout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
            ultraGridLetzteBon.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridLetzteBon.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            ultraGridLetzteBon.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            ultraGridLetzteBon.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            ultraGridLetzteBon.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            ultraGridLetzteBon.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            ultraGridLetzteBon.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            ultraGridLetzteBon.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridLetzteBon.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridLetzteBon.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            ultraGridLetzteBon.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            ultraGridLetzteBon.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            ultraGridLetzteBon.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            ultraGridLetzteBon.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            ultraGridLetzteBon.DisplayLayout.ScrollBarLook.ShowMinMaxButtons = Infragistics.Win.DefaultableBoolean.True;
            
            e.Layout.Bands[0].Columns[0].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
            e.Layout.Bands[0].Columns[3].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
            e.Layout.Bands[0].Columns[4].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
            e.Layout.Bands[0].Columns[3].Format = "HH:mm";
            e.Layout.Bands[0].Columns[0].Width = 70;
            e.Layout.Bands[0].Columns[1].Width = 150;
            e.Layout.Bands[0].Columns[3].Width = 50;
            // The raw integer time is hidden, because column 3 shows the same value formatted as
            // HH:mm.
            e.Layout.Bands[0].Columns[2].Hidden = true;
        }
        
        /// <summary>
        /// Toggles move mode by the button's text. Entering mode takes the table-plan lock and
        /// disables the other bottom controls. Leaving mode re-enables them, records a new change
        /// GUID and releases the lock.
        /// </summary>
        private void btnVerschieben_Click(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (btnVerschieben.Text == "Verschieben")
            {
                // If the lock cannot be taken, move mode is not entered and nothing changes.
                if (!help.kalock.Try_insert_lock(String.Empty, clsKalock.enumTabellen.Tischplan, true))
                    return;

                TischplanAenderungPruefen(false, true);

                btnVerschieben.Font = new Font(btnVerschieben.Font.FontFamily, 10, FontStyle.Bold);
                btnVerschieben.Text = "Verschieben Ende";
                btnVerschieben.BackColor = System.Drawing.Color.Orange;

                VerschiebenRasterShowHide(true);

                foreach (Control ctrl in panelBottom.Controls)
                {
                    // `panelAndocken` stays enabled because it holds the docking options used
                    // while moving.
                    if (ctrl == btnVerschieben || ctrl == panelAndocken)
                        continue;

                    ctrl.Enabled = false;
                }
            }
            else
            {
                btnVerschieben.Font = new Font(btnVerschieben.Font.FontFamily, (float)11.25, FontStyle.Bold);
                btnVerschieben.Text = "Verschieben";
                btnVerschieben.BackColor = Color.LightSteelBlue;

                VerschiebenRasterShowHide(false);

                foreach (Control ctrl in panelBottom.Controls)
                {
                    ctrl.Enabled = true;
                }

                // Stores a fresh table-plan change GUID in `sIxvazaAendGUID` before the lock is
                // released.
                sIxvazaAendGUID = help.Set_TischplanAenderungGUID();

                help.kalock.Delete_lock(String.Empty, clsKalock.enumTabellen.Tischplan);
            }
            xtbTischNr.Focus();
            xtbTischNr.SelectAll();
        }

        /// <summary>
        /// Switches the snap raster on or off and sets `bVerschieben` to match. The fade timer is
        /// created once and stopped on every call, and its index is reset, so a fade still running
        /// from an earlier hide is cut off.
        /// </summary>
        private void VerschiebenRasterShowHide(bool Show)
        {
            bVerschieben = Show;

            if (timerVerschiebenRaster == null)
            {
                timerVerschiebenRaster = new System.Windows.Forms.Timer();
                timerVerschiebenRaster.Interval = 200;
                timerVerschiebenRaster.Tick += new EventHandler(timerVerschiebenRaster_Tick);
            }
            else
            {
                timerVerschiebenRaster.Stop();
            }
            iTimerVerschiebenRasterIndex = 0;

            if (Show == true)
            {
                VerschiebenRasterZeichnen();

                ButtonBorderColorAktiv(false, btnTischZusammen.Parent, btnTischZusammen);
                btnLetzteBon.Visible = false;

                // Selects the `btnAndockenLO` docking option each time move mode starts.
                btnAndocken_Click(btnAndockenLO, new EventArgs());
                panelAndocken.Visible = true;

                for (int i = 0; i < ListLabelRasterVert.Count; i++)
                {
                    ListLabelRasterVert[i].Width = 1;
                    // Lines are spaced by `iTischAndockenRaster` from the panel origin, e.g. with
                    // a spacing of 20 the first line sits at 20 and the second at 40.
                    ListLabelRasterVert[i].Left = iTischAndockenRaster * (i + 1);
                    // A line whose name contains "Dunkel" gets the dark raster colour; all other
                    // lines get the light one.
                    ListLabelRasterVert[i].BackColor = (ListLabelRasterVert[i].Name.Contains("Dunkel")) ? colorRasterDunkel : colorRasterHell;
                    ListLabelRasterVert[i].Visible = true;
                    ListLabelRasterVert[i].Parent = RaumAktuell.TischPanel;
                }
                for (int i = 0; i < ListLabelRasterHor.Count; i++)
                {
                    ListLabelRasterHor[i].Height = 1;
                    ListLabelRasterHor[i].Top = iTischAndockenRaster * (i + 1);
                    ListLabelRasterHor[i].BackColor = (ListLabelRasterHor[i].Name.Contains("Dunkel")) ? colorRasterDunkel : colorRasterHell;
                    ListLabelRasterHor[i].Visible = true;
                    ListLabelRasterHor[i].Parent = RaumAktuell.TischPanel;
                }

                lblTischZeichnenVerschieben.Parent = RaumAktuell.TischPanel;
                panelTischPanelMouseMove.Parent = RaumAktuell.TischPanel;
            }
            else
            {
                // Hiding first makes the lines transparent. The timer then sets them invisible one
                // after another.
                foreach (Control ctrl in ListLabelRasterVert)
                {
                    ctrl.BackColor = Color.Transparent;
                }
                foreach (Control ctrl in ListLabelRasterHor)
                {
                    ctrl.BackColor = Color.Transparent;
                }
                panelAndocken.Visible = false;
                btnLetzteBon.Visible = true;

                foreach (clsTischButton tisch in ListTische)
                {
                    tisch.Cursor = Cursors.Default;
                }
                foreach (clsLabel lbl in ListLabels)
                {
                    lbl.Cursor = Cursors.Default;
                }
                foreach (clsGrafik grafik in ListGrafik)
                {
                    grafik.Cursor = Cursors.Default;
                }

                // Starts the gradual hide handled by `timerVerschiebenRaster_Tick`.
                timerVerschiebenRaster.Start();
            }
            // Restores the stacking order after the raster lines and helper panels were reparented
            // into the table panel.
            OverlappingControlsHierarchy();
        }
        /// <summary>
        /// Each 200 ms tick hides one horizontal and one vertical line at the same index. The timer
        /// stops on the first tick where the index has passed both lists. For example, with 5
        /// horizontal and 8 vertical lines, ticks 1–8 hide lines and tick 9 resets the index and
        /// stops.
        /// </summary>
        private void timerVerschiebenRaster_Tick(object sender, EventArgs e)
        {
            if (iTimerVerschiebenRasterIndex < ListLabelRasterHor.Count)
                ListLabelRasterHor[iTimerVerschiebenRasterIndex].Visible = false;
            if (iTimerVerschiebenRasterIndex < ListLabelRasterVert.Count)
                ListLabelRasterVert[iTimerVerschiebenRasterIndex].Visible = false;

            if (iTimerVerschiebenRasterIndex < ListLabelRasterHor.Count || iTimerVerschiebenRasterIndex < ListLabelRasterVert.Count)
                iTimerVerschiebenRasterIndex++;
            else
            {
                iTimerVerschiebenRasterIndex = 0;
                timerVerschiebenRaster.Stop();
            }
        }

        #endregion
    }
}
