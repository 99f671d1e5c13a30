/*
 * Rebuilds the booked-positions list of the DboxBonieren form from the pipe-separated rows in
 * _MKD.KasseDaten.ListeBonierteArtikel, shows the totals and restores the selected row. The same
 * part also maps function keys to button handlers, builds the records sent through
 * KassePelrivexFilePCOM.WriteKasseFile, and opens the modal sub-dialogs. Most of those dialog
 * helpers first stop keyboardhook and the tmTg timer. State is shared through form fields:
 * RefreshBonierteArtikel fills hashTiPos, which WriteBonierungToCode reads to translate aktTiPos.
 * iPosIndex and the isStornoAktiv, isSammelnAktiv and isUpDown flags decide which row a refresh
 * selects. scaleX, set by the resizer, sizes the discount columns.
 */
namespace KassePelrivexBoniersystem {
    using System;
    
    
    public partial class DboxBonieren
    {
        /// <summary>
        /// Refresh die Bonierte Artikel im Rechnung
        /// </summary>
        private void RefreshBonierteArtikel(bool isEditAktiv)
        {
            string vorzeichenSumme = "+";
            string vorzeichenKopf = "+";
            string vorzeichenSumme2 = "+";
            double betrag = 0d;
            double summe = 0d;
            double kopfMenge = 0d;
            double summe2 = 0d;
            string sortierung = string.Empty;
            string sortNummer = string.Empty;
            bool markiert = false;
            // Emptied first so the map holds only the positions of this refresh;
            // WriteBonierungToCode looks up aktTiPos in it afterwards.
            hashTiPos.Clear();
            try
            {
                // Column 2 shows field 4, column 7 the discount and column 8 the amount. Large
                // rows hide columns 2, 7 and 8. Otherwise columns 7 and 8 get widths scaled by
                // scaleX only while rabattAktiv is set.
                if (_MKD.KasseDaten.BonierzeilenGroß)
                {
                    lstPositionen.Scrollable = false;
                    if (lstPositionen.Columns.Count > 7) lstPositionen.Columns[7].Width = 0;
                    if (lstPositionen.Columns.Count > 8) lstPositionen.Columns[8].Width = 0;
                    lstPositionen.Columns[2].Width = 0;
                    lstPositionen.Invalidate();
                }
                else if (!rabattAktiv)
                {
                    // The count check guards the index, and the empty catch ignores any other
                    // failure so that hiding the column never stops the refresh.
                    try
                    {
                        if (lstPositionen.Columns.Count > 7) lstPositionen.Columns[7].Width = 0;
                    }
                    catch
                    {
                    }
                }
                else
                {
                    try
                    {
                        // Widths are fixed base values times the resizer's X scale, so at scaleX
                        // 1.5 the discount column is 60 and the amount column 75 pixels wide.
                        lstPositionen.Columns[7].Width = (int)(40d * scaleX);
                        lstPositionen.Columns[8].Width = (int)(50d * scaleX);
                    }
                    catch
                    {
                    }
                }

                // The zero total is set before the early returns, so an empty or null list leaves
                // the label at zero. The finally block still resumes layout and ends the update.
                lblSuTisch.Text = clsVariablen.SetToNull2NachKomma;
                // BeginUpdate and SuspendLayout are paired with EndUpdate and ResumeLayout in the
                // finally block, which also runs on the early returns below.
                lstPositionen.BeginUpdate();
                lstPositionen.SuspendLayout();
                lstPositionen.Items.Clear();
                if (_MKD.KasseDaten.ListeBonierteArtikel == null) return;
                if (_MKD.KasseDaten.ListeBonierteArtikel.Count == 0) return;
                // A red Mwst button is put back to its normal colour and the text "Mwst: 1"
                // whenever there are positions to show.
                if (btnMwst.BackColor == System.Drawing.Color.Red)
                {
                    btnMwst.BackColor = vglButtonColor;
                    btnMwst.Text = "Mwst: 1";
                }

                foreach (string zeile in _MKD.KasseDaten.ListeBonierteArtikel)
                {
                    // Each row is split on '|'. Amount and price fields are integers in hundredths
                    // and quantities are in thousandths, so "2500" as a quantity becomes 2.5.
                    string[] felder = zeile.Split('|');
                    // A table-number row only updates the table label. For example, "TINR|1250"
                    // gives 12.50. It adds no list item.
                    if (felder[0].Contains("TINR"))
                    {
                        decimal tischNr = Math.Round(decimal.Parse(felder[1]) / 100m, 2);
                        lblTischnummer.Text = string.Format("{0:F2}", tischNr);
                        continue;
                    }

                    string posId = felder[0];
                    string text = felder[1];
                    // Only a minus is kept as the sign prefix, and it keeps its original padding;
                    // any other value displays without a sign.
                    string vorzeichen = felder[2].Trim() == "-" ? felder[2] : string.Empty;
                    double menge = double.Parse(felder[3]) / 1000d;
                    int wert4 = int.Parse(felder[4]);
                    int wert5 = int.Parse(felder[5]);
                    string feld6 = felder[6];
                    double preis = double.Parse(felder[7]) / 100d;
                    // The amount comes from field 14 even though fields 8 to 13 are read after it.
                    // For example, "1999" becomes 19.99.
                    betrag = double.Parse(felder[14]) / 100d;
                    string bonText = felder[8].Trim();
                    double rabatt = double.Parse(felder[9]) / 100d;
                    double rabattBetrag = double.Parse(felder[10]) / 100d;
                    // The sum sign and sum are overwritten on every position row, so the totals
                    // shown after the loop are those of the last row.
                    vorzeichenSumme = felder[11];
                    summe = double.Parse(felder[12]) / 100d;
                    // The header quantity exists only in rows longer than 16 fields. It is also
                    // overwritten per row, and the finally block shows the last value in column
                    // 1's header.
                    if (felder.Length > 16)
                    {
                        vorzeichenKopf = felder[16];
                        kopfMenge = double.Parse(felder[17]) / 1000d;
                        if (vorzeichenKopf == "-") kopfMenge *= -1d;
                    }
                    string tiPos = felder[13];
                    // Only positions with a real table position, anything other than "00000", are
                    // recorded. They are keyed by position id for WriteBonierungToCode.
                    if (tiPos != "00000") hashTiPos.Add(posId, tiPos);

                    // The number in field 15 is shown in the last column only when the row has a
                    // bon text; zero shows as empty.
                    if (!string.IsNullOrEmpty(bonText))
                    {
                        int nummer = int.Parse(felder[15]);
                        sortNummer = nummer == 0 ? string.Empty : nummer.ToString();
                    }
                    else sortNummer = string.Empty;

                    // With bon sorting on, the sort column shows the bon text. Without a text it
                    // shows field 15's number instead, again blank for zero.
                    if (_MKD.KasseDaten.Bonsortierung)
                    {
                        if (!string.IsNullOrEmpty(bonText)) sortierung = bonText;
                        else
                        {
                            int sortWert = int.Parse(felder[15]);
                            sortierung = sortWert == 0 ? string.Empty : sortWert.ToString();
                        }
                    }

                    // Marking flag and second sum exist only in rows longer than 18 fields.
                    // markiert is not reset per row, so a shorter row keeps the previous row's
                    // flag.
                    if (felder.Length > 18)
                    {
                        markiert = felder[18].Trim() == "1";
                        vorzeichenSumme2 = felder[19];
                        summe2 = double.Parse(felder[20]) / 100d;
                        if (vorzeichenSumme2 == "-") kopfMenge *= -1d;
                    }

                    System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem(text);
                    item.Tag = posId;
                    // Quantity is formatted with the current culture after scaling, so "1500" with
                    // a "-" sign shows as "-1.5" or "-1,5".
                    item.SubItems.Add(vorzeichen + menge.ToString());
                    item.SubItems.Add(wert4.ToString());
                    item.SubItems.Add(wert5.ToString());
                    item.SubItems.Add(feld6);
                    // Column 5 shows either the line amount, negated for minus rows, or the unit
                    // price. The negation also carries into column 8 below, but only in amount
                    // mode.
                    if (clsVariablen.ShowBetragBoniersystem)
                    {
                        if (vorzeichen == "-") betrag *= -1d;
                        item.SubItems.Add(clsHelpFunc.FormatDouble2(betrag));
                    }
                    else
                    {
                        item.SubItems.Add(clsHelpFunc.FormatDouble2(preis));
                    }

                    System.Windows.Forms.ListViewItem.ListViewSubItem sortSpalte =
                        item.SubItems.Add(_MKD.KasseDaten.Bonsortierung ? sortierung : bonText);
                    if (markiert)
                    {
                        // WinForms applies a sub-item's own BackColor only when the item stops
                        // using one style for all sub-items. The "R" tag marks the red cell for
                        // other code.
                        item.UseItemStyleForSubItems = false;
                        sortSpalte.BackColor = System.Drawing.Color.Red;
                        sortSpalte.Tag = "R";
                    }
                    // Discount is shown only when positive, so zero or negative discounts leave
                    // the cell empty.
                    item.SubItems.Add(rabatt > 0d ? rabatt.ToString() : string.Empty);
                    item.SubItems.Add(clsHelpFunc.FormatDouble2(betrag));
                    item.SubItems.Add(sortNummer);
                    lstPositionen.Items.Add(item);
                }

                // Red text marks a negative table total and green a non-negative one. The second
                // total uses light salmon for negative and black otherwise.
                if (vorzeichenSumme == "-")
                {
                    summe *= -1d;
                    lblSuTisch.ForeColor = System.Drawing.Color.Red;
                }
                else
                {
                    lblSuTisch.ForeColor = System.Drawing.Color.Green;
                }
                if (vorzeichenSumme2 == "-")
                {
                    summe2 *= -1d;
                    lblSuTisch2.ForeColor = System.Drawing.Color.LightSalmon;
                }
                else
                {
                    lblSuTisch2.ForeColor = System.Drawing.Color.Black;
                }

                lblSuTisch.Text = clsHelpFunc.FormatDouble2(summe);
                // The second total appears in brackets, e.g. "(12.50)", and is hidden when it is
                // exactly zero.
                if (summe2 != 0d)
                {
                    lblSuTisch2.Text = "(" + clsHelpFunc.FormatDouble2(summe2) + ")";
                    lblSuTisch2.Visible = true;
                }
                else lblSuTisch2.Visible = false;

                // With the lock feature on, polling of the lock key is re-enabled after a refresh,
                // except while a position is being edited.
                if (_MKD.KasseDaten.SchlossAktiviert && !isEditAktiv)
                {
                    clsVariablen.bNoPollingKey = false;
                }

                try
                {
                    // In storno mode the list keeps the cursor on the working position. iPosIndex
                    // -1 selects the last row, and an index still inside the list selects that
                    // row.
                    if (isStornoAktiv)
                    {
                        if (iPosIndex == -1)
                        {
                            if (lstPositionen.Items.Count > 0)
                            {
                                lstPositionen.Items[lstPositionen.Items.Count - 1].Selected = true;
                            }
                        }
                        else if (lstPositionen.Items.Count >= iPosIndex + 1)
                        {
                            lstPositionen.Items[iPosIndex].Selected = true;
                        }
                        else
                        {
                            // When the list has shrunk past iPosIndex, the row before it is
                            // selected and the index is cleared. For example, with 4 rows and
                            // iPosIndex 4, row 3 is selected.
                            int vorherigerIndex = iPosIndex - 1;
                            iPosIndex = -1;
                            lstPositionen.Items[vorherigerIndex].Selected = true;
                        }
                        return;
                    }
                    if (isEditAktiv)
                    {
                        // In edit mode the edited row is reselected directly. An index outside the
                        // list throws and is only logged by the inner catch.
                        lstPositionen.Items[iPosIndex].Selected = true;
                        return;
                    }
                    // Outside storno and edit modes, up/down navigation, collect mode or an index
                    // beyond the list all clear iPosIndex. The last row is then selected.
                    if (isUpDown)
                    {
                        iPosIndex = -1;
                    }
                    if (isSammelnAktiv)
                    {
                        iPosIndex = -1;
                        isSammelnAktiv = false;
                    }
                    if (iPosIndex >= lstPositionen.Items.Count)
                    {
                        iPosIndex = -1;
                    }
                    if (lstPositionen.Items.Count > 0)
                    {
                        lstPositionen.Items[lstPositionen.Items.Count - 1].Selected = true;
                    }
                }
                catch (System.Exception ex)
                {
                    new clsLogException(ex, clsVariablen.Workstation);
                }
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
            }
            finally
            {
                // The quantity header shows the header quantity truncated toward zero, e.g. 2.9
                // becomes "2" and -1.7 becomes "-1", or "Me" when it is zero.
                if (kopfMenge != 0d) lstPositionen.Columns[1].Text = ((int)kopfMenge).ToString();
                else lstPositionen.Columns[1].Text = "Me";
                lstPositionen.ResumeLayout(false);
                lstPositionen.PerformLayout();
                lstPositionen.EndUpdate();
                // Scrolling is switched off after every refresh, whichever column branch ran
                // above.
                lstPositionen.Scrollable = false;
                if (clsVariablen.LogSuTischEinstellung) RefreshSuTisch_Explicit();
            }
        }

        private void txtEingabe_Leave(object sender, System.EventArgs e)
        {
        }

        private void txtEingabe_TextChanged(object sender, System.EventArgs e)
        {
        }

        private void txtEingabe_Enter(object sender, System.EventArgs e)
        {
        }

        private void txtEingabe_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Each key is tested separately, but an event carries one KeyCode, so at most one
            // branch runs. Return triggers the display button and Escape triggers logoff.
            if (e.KeyCode == System.Windows.Forms.Keys.Return)
            {
                btnAnzg_Click(sender, e);
            }
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                btnPushButton_Click(btnAbmelden, null);
            }
            // NumPad0 only sets a flag here; ResetMengenEingabe clears it again.
            if (e.KeyCode == System.Windows.Forms.Keys.NumPad0) isNullPressed = true;
            if (e.KeyCode == System.Windows.Forms.Keys.F6)
            {
                // Most function keys stop the keyboard hook before opening their action. F9
                // restarts the hook after the intermediate bill, and Alt+F4 only restarts the
                // hook.
                keyboardhook.Stop();
                btnSto_Click(btnSto, new System.EventArgs());
            }
            if (e.KeyCode == System.Windows.Forms.Keys.F9)
            {
                btnPushButton_Click(btnZwBon, new System.EventArgs());
                keyboardhook.Start();
            }
            if (e.KeyCode == System.Windows.Forms.Keys.F4)
            {
                if (!e.Alt)
                {
                    keyboardhook.Stop();
                    btnPushButton_Click(btnWB, new System.EventArgs());
                }
                else keyboardhook.Start();
            }
            if (e.KeyCode == System.Windows.Forms.Keys.F3)
            {
                keyboardhook.Stop();
                btnPushButton_Click(btnSplt, new System.EventArgs());
            }
            if (e.KeyCode == System.Windows.Forms.Keys.F2)
            {
                keyboardhook.Stop();
                btnPushButton_Click(btnRE, new System.EventArgs());
            }
        }

        /// <summary>
        /// Reset Mengeneingabe
        /// </summary>
        private void ResetMengenEingabe()
        {
            // Returns the input box to quantity entry. It clears the numpad-zero flag and the OK
            // label, allows up to 20 characters and sets eingabeMenge.
            isNullPressed = false;
            txtEingabe.Focus();
            txtEingabe.Text = string.Empty;
            txtEingabe.MaxLength = 20;
            lblEingabeOK.Text = string.Empty;
            eingabeMenge = true;
        }

        /// <summary>
        /// Get Nr,Text vom Button, speziell für PLU buton
        /// </summary>
        private string GetTextNrButton(object sender)
        {
            try
            {
                // Returns the button's numeric Tag padded to two digits, then sDel, then its
                // caption with line breaks turned into spaces. For example, Tag "7" with caption
                // "Cola\n0,5" gives "07" + sDel + "Cola 0,5". Tags above 99 keep all their digits.
                System.Windows.Forms.Button button = (System.Windows.Forms.Button)sender;
                string text = string.Empty;
                if (button.Tag == null) return string.Empty;
                if (button.Text.Contains("\n"))
                {
                    text = button.Text.Replace("\n", " ");
                }
                else text = button.Text;
                return string.Format("{0:D2}", int.Parse(button.Tag.ToString())) + sDel + text;
            }
            catch (System.Exception ex)
            {
                // A sender that is not a Button, or a non-numeric Tag, lands here. The error is
                // logged and shown, and an empty string is returned.
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("GetTextNrButton: " + ex.Message);
                return string.Empty;
            }
        }

        private string GetOnlyNrButton(object sender)
        {
            try
            {
                // Like GetTextNrButton but returns only the padded number, e.g. "05". Errors are
                // logged without a message box and give an empty string.
                System.Windows.Forms.Button button = (System.Windows.Forms.Button)sender;
                if (button.Tag == null) return string.Empty;
                return string.Format("{0:D2}", int.Parse(button.Tag.ToString()));
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                return string.Empty;
            }
        }

        private void slResizer1_AfterResize(object sender, Klik.Windows.Forms.SizeLib.v3.AfterResizeEventArgs e)
        {
            // Stores the resizer's scale factors for this form, where scaleX sizes the discount
            // columns. It also copies the X and Y factors into clsVariablen.
            scaleFont = e.FontScale;
            scaleX = e.XScale;
            scaleY = e.YScale;
            clsVariablen.XScale = e.XScale;
            clsVariablen.YScale = e.YScale;
        }

        /// <summary>
        /// Write Buchung to COde
        /// </summary>
        /// <param name="vorz"></param>
        /// <param name="menge"></param>
        /// <param name="arnr"></param>
        /// <param name="sparte"></param>
        /// <param name="preis"></param>
        private void WriteBonierungToCode(string vorz, int menge, string arnr, string sparte, int preis)
        {
            // aktTiPos is sent as is unless the last refresh mapped it as a position id to a table
            // position. In that case the mapped value replaces it.
            string tiPos = aktTiPos;
            isBonierungAktiv = true;
            if (hashTiPos.Count > 0)
            {
                if (hashTiPos.Contains(aktTiPos))
                {
                    tiPos = hashTiPos[aktTiPos].ToString();
                }
            }
            // Record layout is sign, quantity padded to 8 digits, article number, price padded to
            // 7 digits, table position and department, joined by sDel. For example, quantity 2000
            // and price 350 give "00002000" and "0000350".
            string daten = vorz + sDel + string.Format("{0:D8}", menge) + sDel + arnr + sDel + string.Format("{0:D7}", preis) + sDel + tiPos + sDel + sparte;
            KassePelrivexFilePCOM.WriteKasseFile("BONIERUNG", daten, _MKD.WS);
        }

        private void WriteBonierungToCode(string vorz, int menge, string arnr, string sparte, string einfg, int preis)
        {
            string tiPos = aktTiPos;
            isBonierungAktiv = true;
            if (hashTiPos.Count > 0)
            {
                if (hashTiPos.Contains(aktTiPos))
                {
                    tiPos = hashTiPos[aktTiPos].ToString();
                }
            }
            // Same record as the other overload, with einfg appended as a seventh field.
            string daten = vorz + sDel + string.Format("{0:D8}", menge) + sDel + arnr + sDel + string.Format("{0:D7}", preis) + sDel + tiPos + sDel + sparte + sDel + einfg;
            KassePelrivexFilePCOM.WriteKasseFile("BONIERUNG", daten, _MKD.WS);
        }

        /// <summary>
        /// Get Zeilenummer gewählten Buchung
        /// </summary>
        private string GetZeilenummer()
        {
            try
            {
                // Returns the one-based number of the first selected row in two digits, so the
                // third row gives "03". With no selection, SelectedItems[0] throws and "00" is
                // returned.
                int zeile = lstPositionen.SelectedItems[0].Index + 1;
                return string.Format("{0:D2}", zeile);
            }
            catch (System.Exception)
            {
                return "00";
            }
        }

        private void btnRabatt_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Works only when no storno is running and a row is selected. Setting
                // isStornoAktiv makes the next refresh keep the cursor on iPosIndex.
                if (!isStornoAktiv)
                {
                    if (lstPositionen.SelectedItems.Count > 0)
                    {
                        isStornoAktiv = true;
                        // The command name is "PBTXTNR" followed by the button's number and
                        // caption; the selected line number is the data.
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), GetZeilenummer(), _MKD.WS);
                    }
                }
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("btnRabatt_Click " + ex.Message);
            }
        }

        /// <summary>
        /// Show StornoMenge -D box
        /// </summary>
        public void ShowStornoMenge()
        {
            try
            {
                // Each dialog helper below stops the keyboard hook and the tmTg timer before its
                // modal dialog; this part does not restart them.
                keyboardhook.Stop();
                tmTg.Enabled = false;
                DboxStornoMenge dbox = new DboxStornoMenge(_MKD);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Show Alter -D box
        /// </summary>
        public void ShowAlter()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                // Same dialog as ShowStornoMenge, opened with an extra true argument.
                DboxStornoMenge dbox = new DboxStornoMenge(_MKD, true);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Reload A-R Buttons
        /// </summary>
        public void RefreshArButtons()
        {
            try
            {
                DisplayArtikelArButtons(_MKD.KasseDaten.Daten2, false);
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Show Rabatt DBox
        /// </summary>
        public void ShowDboxRabatt()
        {
            try
            {
                // Handheld mode uses the frmShowDboxRabattH variant of the discount dialog. Either
                // way, the finally block returns the input to quantity entry, even after an error.
                if (clsVariablen.isHandyModus)
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    KassePelrivexBoniersystem.Forms.frmShowDboxRabattH dboxHandy = new KassePelrivexBoniersystem.Forms.frmShowDboxRabattH(_MKD);
                    dboxHandy.ShowDialog();
                }
                else
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    KassePelrivexBoniersystem.Forms.frmShowDboxRabatt dbox = new KassePelrivexBoniersystem.Forms.frmShowDboxRabatt(_MKD);
                    dbox.ShowDialog();
                }
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxRabatt " + ex.Message);
            }
            finally
            {
                ResetMengenEingabe();
            }
        }

        /// <summary>
        /// Show KasseDisp
        /// </summary>
        public void ShowMbDisp()
        {
            try
            {
                // The display panel takes the article panel's place and size. Each KasseList entry
                // becomes a row: field 1 through GetFormatedDouble3, field 2 as a sub-item, and
                // fields 0 and 3 joined by '|' in the tag.
                pnArtikel.Visible = false;
                pnMBDisp.Visible = true;
                pnMBDisp.Location = pnArtikel.Location;
                pnMBDisp.Size = pnArtikel.Size;
                lstMBDisp.Items.Clear();
                foreach (string eintrag in _MKD.KasseDaten.KasseList)
                {
                    string[] teile = clsHelpFunc.SplittStringData(eintrag);
                    System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem(clsHelpFunc.GetFormatedDouble3(teile[1]));
                    item.SubItems.Add(teile[2].Trim());
                    item.Tag = teile[0].Trim() + "|" + teile[3].Trim();
                    lstMBDisp.Items.Add(item);
                }
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowMBDisp " + ex.Message);
            }
        }

        /// <summary>
        /// Show Chip Aufwerten DBox
        /// </summary>
        public void ShowDboxChipAufwerten()
        {
            try
            {
                // Before the top-up dialog, pending clicks are dropped and the configured chip
                // reader is closed or stopped by its code C, P, S or F. Other codes close nothing.
                _clickBuffer.Clear();
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "C":
                        if (clsVariablen.Ordercard != null) clsVariablen.Ordercard.CloseReader();
                        break;
                    case "P":
                        if (clsVariablen.NfcReader != null) clsVariablen.NfcReader.CloseReader();
                        break;
                    case "S":
                        if (clsVariablen.m_ChipSipass != null) clsVariablen.m_ChipSipass.StopPolling();
                        break;
                    case "F":
                        if (clsVariablen.informACR89QOT != null) clsVariablen.informACR89QOT.StoppReader();
                        break;
                }
                keyboardhook.Stop();
                tmTg.Enabled = false;
                frmDboxChipAufwerten dbox = new frmDboxChipAufwerten(_MKD);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxChipAufwerten " + ex.Message);
            }
        }

        /// <summary>
        /// Show ShowDboxChipVerwaltung DBox
        /// </summary>
        public void ShowDboxChipVerwaltung()
        {
            try
            {
                _clickBuffer.Clear();
                // Readers are released the same way as in ShowDboxChipAufwerten before the
                // management dialog opens.
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "C":
                        if (clsVariablen.Ordercard != null) clsVariablen.Ordercard.CloseReader();
                        break;
                    case "P":
                        if (clsVariablen.NfcReader != null) clsVariablen.NfcReader.CloseReader();
                        break;
                    case "S":
                        if (clsVariablen.m_ChipSipass != null) clsVariablen.m_ChipSipass.StopPolling();
                        break;
                    case "F":
                        if (clsVariablen.informACR89QOT != null) clsVariablen.informACR89QOT.StoppReader();
                        break;
                }
                keyboardhook.Stop();
                tmTg.Enabled = false;
                frmShowDboxChipVerwaltung dbox = new frmShowDboxChipVerwaltung(_MKD);
                dbox.ShowDialog();
                // Unless the dialog asks to keep the reader off, isChipAktiv is cleared for codes
                // P, C, B, S and F. Code F also sets IsChipButtonBoniersystem.
                if (dbox.DoNotEnableCardReader) return;
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "P":
                    case "C":
                    case "B":
                    case "S":
                        isChipAktiv = false;
                        break;
                    case "F":
                        _MKD.KasseDaten.IsChipButtonBoniersystem = true;
                        isChipAktiv = false;
                        break;
                }
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxChipVerwaltung " + ex.Message);
            }
        }

        /// <summary>
        /// Show Preis DBox
        /// </summary>
        public void ShowPreis()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                // The dialog is kept in the showDboxPreis field instead of a local variable;
                // ShowWaage does the same with showDboxWaage.
                showDboxPreis = new DboxPreis(_MKD);
                showDboxPreis.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowPreis " + ex.Message);
            }
        }

        /// <summary>
        /// Show Kilowaage DBox
        /// </summary>
        public void ShowWaage()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                showDboxWaage = new DboxWaage(_MKD);
                showDboxWaage.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowWaage " + ex.Message);
            }
        }

        /// <summary>
        /// Show DBox Zählerstand
        /// </summary>
        public void ShowDboxZaehlerstand()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                // The two boolean arguments select the mode: (true, false) here for meter readings
                // and (false, true) in ShowDboxIstbestand for actual stock.
                KassePelrivexBoniersystem.Forms.frmShowDboxZaehler dbox = new KassePelrivexBoniersystem.Forms.frmShowDboxZaehler(_MKD, true, false);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxZaehler " + ex.Message);
            }
        }

        /// <summary>
        /// Show DBox Stornogrund
        /// </summary>
        public void ShowStornoGrund()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                DboxStornogrund dbox = new DboxStornogrund(_MKD);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxStornoGrund " + ex.Message);
            }
        }

        /// <summary>
        /// Show DBox Istbestand
        /// </summary>
        public void ShowDboxIstbestand()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                KassePelrivexBoniersystem.Forms.frmShowDboxZaehler dbox = new KassePelrivexBoniersystem.Forms.frmShowDboxZaehler(_MKD, false, true);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxIstbestand " + ex.Message);
            }
        }

        public void ShowDboxBeilagen()
        {
            try
            {
                // Unlike the other helpers, this one leaves the keyboard hook and timer running.
                // It only sets isFixeBeilagen before the side-dish dialog.
                isFixeBeilagen = true;
                DboxBeilagen dbox = new DboxBeilagen(_MKD);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxBeilagen " + ex.Message);
            }
        }

        public void ShowDboxAnzahlung()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                DboxBedienerTischUebergabe dbox = new DboxBedienerTischUebergabe(_MKD, true);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxAnzahlung " + ex.Message);
            }
        }

        public void ShowDboxZaDisp()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                DboxZlDisp dbox = new DboxZlDisp(_MKD, true);
                dbox.ShowDialog();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxZaDisp " + ex.Message);
            }
        }

        public void ShowDboxProduktInfo()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                // Chip polling is disabled and isProduktInfoAktiv is set only while the dialog is
                // open. Both are restored after it closes normally.
                DisablePollingModeChipLeser();
                isProduktInfoAktiv = true;
                frmProduktInfo dbox = new frmProduktInfo(_MKD);
                dbox.ShowDialog();
                isProduktInfoAktiv = false;
                SetPollingModeChipLeser();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxProduktInfo " + ex.Message);
            }
        }

        public void ShowDboxLagerBestand()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                // Same sequence as ShowDboxProduktInfo, but it opens the stock dialog.
                DisablePollingModeChipLeser();
                isProduktInfoAktiv = true;
                frmLagerBestand dbox = new frmLagerBestand(_MKD);
                dbox.ShowDialog();
                isProduktInfoAktiv = false;
                SetPollingModeChipLeser();
            }
            catch (System.Exception ex)
            {
                new clsLogException(ex, clsVariablen.Workstation);
                System.Windows.Forms.MessageBox.Show("ShowDboxProduktInfo " + ex.Message);
            }
        }

        /// <summary>
        /// Artikel Btn ändern
        /// </summary>
        /// <param name="endis"></param>
        private void SetAenderungVisible(bool endis)
        {
            // true shows the normal booking panels, the total and the input; false hides them and
            // shows only pnEdit, so exactly one of the two views is visible.
            pnArtikel.Visible = endis;
            pnSparten.Visible = endis;
            pnFunktionen.Visible = endis;
            pnAnzeige.Visible = endis;
            btnEdit.Visible = endis;
            lblSuTisch.Visible = endis;
            lblEingabeOK.Visible = endis;
            txtEingabe.Visible = endis;
            pnEdit.Visible = !endis;
        }

        /// <summary>
        /// Bonsortierungsmenu
        /// </summary>
        private System.Collections.Generic.List<string> SelectTableBonsortierung()
        {
            System.Collections.Generic.List<string> liste = null;
            try
            {
                liste = new System.Collections.Generic.List<string>();
                // Reads articles 9900 to 9999 and lists each as its offset from 9900 plus its
                // name, so article 9903 "Vorspeise" becomes "3-Vorspeise".
                System.Data.DataTable tabelle = clsVariablen.BtrvAccess.GetKaarBonsort(9900, 9999);
                int anzahl = 0;
                foreach (System.Data.DataRow row in tabelle.Rows)
                {
                    anzahl++;
                    int nummer = int.Parse(row["arnr"].ToString()) - 9900;
                    liste.Add(nummer.ToString() + "-" + row["arbez"].ToString());
                    // Stops once BonsortierungBegrenzung entries are listed. A limit of zero or
                    // less still yields the first entry, because the check follows the Add.
                    if (anzahl >= _MKD.KasseDaten.BonsortierungBegrenzung)
                    {
                        break;
                    }
                }
                return liste;
            }
            catch (System.Exception ex)
            {
                // Any failure is logged and gives null, whereas an empty result set gives an empty
                // list, so callers must handle both.
                new clsLogException(ex, clsVariablen.Workstation);
                return null;
            }
        }
    }
}
