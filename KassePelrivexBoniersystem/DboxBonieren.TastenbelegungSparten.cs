/*
 * Builds the touch layout of the ordering form from configuration data and lookup tables.
 * InitDisplayButtons reads the '|'-separated record in KasseDaten.Daten by field position, fills
 * the header labels, maps 27 function codes onto the fixed buttons, rearranges btnZwBon when code
 * 20 is present, and resolves aktKarte from tabKarten. DisplaySparten fills pnSparten with one
 * button per tabKarten row of a Karte; DisplaySubSparten swaps these for the tabSubSparten rows of
 * one hauptsparte plus a back button; CheckSubSparten tells whether such rows exist.
 * DisplayArtikel fills pnArtikel with the tabArtikel rows of one sparte, sized by the row count
 * and paged through lastIndex. The methods share form state: the selected sparte, the spkurz maps
 * hashproSp/hashproUSp, lastIndex, and the saved bounds of pnBeilKarte, btnKarte and btnBeilagen,
 * which both sparte methods restore before writing a PREISE? request.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using ReportMRT;
using PelrivexKasseIFKaufmannInterface;
using PelrivexKasseElPayInterface;
using WaiterKeyGastwareLib;

using PelrivexPipesDll;
using System.IO.Ports;
using PC_Bonierung;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : System.Windows.Forms.Form
    {
        #region DisplayButtons
        /// <summary>
        /// Fields of KasseDaten.Daten are read by fixed index: 0–26 button codes, 27 table number,
        /// 28–29 guest, 30 price level, 31 _retr, 32 Karte assignment, 33 date, 34 operator, 35
        /// Mwst, 38 flags. Any exception is logged and swallowed, so the form keeps whatever was
        /// set before the failing step.
        /// </summary>
        private void InitDisplayButtons()
        {
            string[] arr;
            bool barKomplett = false;
            // pos is a progress marker that only the catch blocks read; they append it to the log
            // text to show how far the method got before it failed.
            int pos = 0;
            SetDisplayButtonsVisible();
            pos = 1;
            rabattAktiv = false;
            pos = 2;
            try
            {
                // arr[32] and arr[38] are read first, so a record with fewer than 39 fields throws
                // IndexOutOfRangeException before any label is touched.
                arr = this._MKD.KasseDaten.Daten.Split('|');
                pos = 3;
                string KartenZuordnung = arr[32];
                this._MKD.KasseDaten.KartenZuOrdnungKurz = KartenZuordnung;
                pos = 4;
                // Only the first character counts: '1' sets isArtikelStammEnabled, any other
                // character clears it, and an empty field leaves the earlier value.
                char[] fonts = arr[38].ToCharArray();
                if (fonts.Length > 0)
                {
                    if (fonts[0] == '1') isArtikelStammEnabled = true;
                    else isArtikelStammEnabled = false;
                }



                // The guest values go to the *2 labels, and the other label pair is blanked.
                lblGastKurz2.Text = arr[28].Trim();
                pos = 8;
                lblGastname2.Text = arr[29].Trim();
                lblGastname.Text = string.Empty;
                lblGastKurz.Text = string.Empty;
                pos = 9;
                aktPreisebene = arr[30].Trim();
                // An empty price level hides the label instead of showing "Preisebene: " with
                // nothing after it.
                if (string.IsNullOrEmpty(aktPreisebene))
                {
                    lblPreisEbene.Visible = false;
                }
                else
                {
                    lblPreisEbene.Visible = true;
                    lblPreisEbene.Text = "Preisebene: " + aktPreisebene;
                }
                pos = 10;
                _retr = arr[31].Trim();
                pos = 11;
                lblRetr.Text = _retr;
                pos = 12;
                // Field 27 holds the table number in hundredths and is parsed with the current
                // culture. Example: "1250" becomes 12.50 and "99500" becomes 995.00, which sets
                // tiFassung.
                decimal tiDec = Math.Round(Decimal.Parse(arr[27]) / (decimal)100, 2);
                lblTischnummer.Text = String.Format("{0:F2}", tiDec);
                pos = 13;
                // tiFassung later changes DisplayArtikel: it selects rows with art 'E' and shows
                // each row's own einheit instead of stock values from Daten2.
                if (tiDec == (decimal)995) tiFassung = true;
                else tiFassung = false;
                pos = 14;
                // The raw date string is also kept in clsVariablen.Kassendatum; only the label
                // uses the parsed form.
                lblTagesdatum.Text = clsHelpFunc.GetDateFromString(arr[33]).ToShortDateString();
                clsVariablen.Kassendatum = arr[33];

                pos = 15;
                lblBediener.Text = arr[34];
                pos = 16;
                btnMwst.Text = "Mwst: " + arr[35];
                pos = 17;
                bool zwBonAktiv = false;
                int value = 0;
                pos = 18;
                // Each of fields 0–26 carries a function code. The code chooses the button, and
                // code − 1 is the ButtonText index handed to SetButtonText. Codes without a case,
                // such as 0, are skipped. A non-numeric field throws FormatException, which ends
                // the loop and leaves the later buttons unset.
                for (int i = 0; i < 27; i++)
                {
                    value = int.Parse(arr[i]) - 1;
                    pos = 19;
                    // Several codes land on the same button, so when two fields carry such codes
                    // the later field's text and Tag win.
                    switch (int.Parse(arr[i]))
                    {
                        case 1:
                            SetButtonText(btnAbmelden, value);
                            pos = 20;
                            break;
                        case 32:
                            SetButtonText(btnAbmelden, value);
                            break;
                        case 33:
                            // Code 33 shows btnGang only when lGaengeListe holds at least one
                            // entry; otherwise the field has no effect.
                            if (clsVariablen.lGaengeListe.Count > 0)
                            {
                                SetButtonText(btnGang, value);
                            }
                            break;
                        case 2:
                            SetButtonText(btnTi, value);
                            SetButtonText(btnTi2, value);
                            // btnTi2 gets the same ButtonText entry minus its last character. An
                            // empty entry makes Remove(-1) throw, which ends the loop through the
                            // general catch.
                            btnTi2.Text = btnTi2.Text.Remove(btnTi2.Text.Length - 1);

                            break;
                        case 3:
                            SetButtonText(btnTi, value);
                            SetButtonText(btnTi2, value);
                            btnTi2.Text = btnTi2.Text.Remove(btnTi2.Text.Length - 1);
                            pos = 22;
                            break;
                        case 4:
                            SetButtonText(btnRetr, value);
                            pos = 23;
                            break;
                        case 5:
                            SetButtonText(btnRetr, value);
                            pos = 24;
                            break;
                        case 6:
                            SetButtonText(btnBeilagen, value);
                            pos = 25;
                            // In SB mode the fixed label "Extras" overrides the ButtonText entry,
                            // and btnBeilagen takes the Karte colours like the sparte buttons.
                            if (clsVariablen.isSBModus) btnBeilagen.Text = "Extras";
                            btnBeilagen.BackColor = this.KartenBackColor;
                            btnBeilagen.ForeColor = this.KartenForeColor;
                            break;
                        case 7:
                            SetButtonText(btnKarte, value);
                            btnKarte.Enabled = true;
                            
                            pos = 26;
                            break;
                        case 8:
                            SetButtonText(btnSto, value);
                            pos = 27;
                            break;
                        case 9:
                            SetButtonText(btnRabatt, value);
                            // rabattAktiv was reset to false at the start, so it is true only when
                            // some field carries code 9.
                            rabattAktiv = true;
                            pos = 28;
                            break;
                        case 10:
                            SetButtonText(btnAr, value);
                            pos = 29;
                            break;
                        case 11:
                            SetButtonText(btnEdit, value);
                            pos = 30;
                            break;
                        case 12:
                            SetButtonText(btnRE, value);
                            pos = 31;
                            break;
                        case 13:
                            SetButtonText(btnRE, value);
                            pos = 32;
                            break;
                        case 14:
                            // The target depends on the field position: code 14 in field 15
                            // becomes btnSammeln, and in any other field it becomes btnSplt.
                            if (i==15)
                            {
                                SetButtonText(btnSammeln, value);
                                pos = 33;
                            }
                            else
                            {
                                SetButtonText(btnSplt, value);
                                pos = 34;
                            }
                         
                            break;
                        case 15:
                            // Code 15 in field 25 becomes btnBarNormal, and in any other field it
                            // becomes btnSplt.
                            if (i == 25)
                            {
                                SetButtonText(btnBarNormal, value);
                            }
                            else
                            {
                                SetButtonText(btnSplt, value);
                            }
                            pos = 35;
                            break;
                        case 16:
                            SetButtonText(btnSplt, value);
                            pos = 36;
                            break;
                        case 17:
                            // Code 17 in field 12 becomes btnZwReSB with the fixed label "ZW-R",
                            // and elsewhere it becomes btnWB.
                            if (i == 12)
                            {
                                SetButtonText(btnZwReSB, value);
                                btnZwReSB.Text = "ZW-R";
                                pos = 37;
                            }
                            else
                                SetButtonText(btnWB, value);
                            pos = 38;
                            break;
                        case 18:
                            SetButtonText(btnWB, value);
                            pos = 39;
                            break;
                        case 19:
                            // Code 19 in field 17 becomes btnZwBonSB labelled "ZW-B", and
                            // elsewhere it becomes btnZwBon.
                            if (i == 17)
                            {
                                SetButtonText(btnZwBonSB, value);
                                btnZwBonSB.Text = "ZW-B";
                                pos = 40;
                            }
                            else
                            {
                                SetButtonText(btnZwBon, value);
                                pos = 41;
                            }
                            break;
                        case 20:
                            // Code 20 also sets zwBonAktiv, which triggers the btnZwBon relocation
                            // after the loop.
                            zwBonAktiv = true;
                            SetButtonText(btnZwBon, value);
                            pos = 42;
                            break;
                        case 21:
                            SetButtonText(btnCC, value);
                            pos = 43;
                            break;
                        case 22:
                            SetButtonText(btnSammeln, value);
                            pos = 44;
                            break;
                        case 23:
                            SetButtonText(btnBK, value);
                            pos = 45;
                            break;
                        case 24:
                            SetButtonText(btnPGM, value);
                            pos = 46;
                            break;
                        case 25:
                            SetButtonText(btnBestellvorschlag, value);
                            pos = 47;
                            break;
                        case 26:
                            SetButtonText(btnBestellvorschlag, value);
                            pos = 48;
                            break;
                        case 27:
                            SetButtonText(btnMwst, value);
                            pos = 49;
                            break;
                        case 28:
                            SetButtonText(btnProduktInfo, value);
                            pos = 50;
                            break;
                        case 29:
                            SetButtonText(btnZwBonSB, value);
                            pos = 51;
                            break;
                        case 30:
                            SetButtonText(btnMBDisp, value);
                            pos = 53;
                            break;
                        case 31:
                            SetButtonText(btnSammeln, value);
                            pos = 54;
                            break;
                        case 34:
                            SetButtonText(btnBestellvorschlag, value);
                            pos = 55;
                            break;
                        case 35:
                            showZoomButton = true;
                            SetButtonText(btnZoom, value);
                            pos = 56;
                            break;
                        case 36:
                            // Code 36 also sets barKomplett, which after the loop appends
                            // Fremdwaehrung to btnBarNormal and changes where btnWB is placed.
                            barKomplett = true;
                            SetButtonText(btnBarNormal, value);
                            pos = 57;
                            break;
                    }
                }
                // The suffix is appended after the loop, so it is added once even if code 36
                // appears in several fields; each SetButtonText call rewrites the text first.
                if (barKomplett)
                {
                    btnBarNormal.Text = btnBarNormal.Text + " " + this._MKD.KasseDaten.Fremdwaehrung;
                }
                // When code 20 was seen, btnZwBon is moved into a slot that depends on btnWB and
                // btnCC. The Enabled and Visible checks read the state left by
                // SetDisplayButtonsVisible and by the loop above.
                if (zwBonAktiv)
                {
                    // If both btnWB and btnCC are disabled, btnZwBon alone takes a 190×86 slot at
                    // picWB.
                    if (btnWB.Enabled == false && btnCC.Enabled == false)
                    {
                        btnZwBon.Size = new Size(190, 86);
                        btnZwBon.Location = this.picWB.Location;
                    }
                    else
                    {
                        if (btnCC.Visible == false)
                        {
                            // Only a btnWB whose text contains "Wunschbon" is narrowed to btnRE's
                            // width and loses its image, and only then does btnZwBon move into the
                            // picPos slot.
                            if(btnWB.Text.Contains("Wunschbon"))
                            {
                                btnWB.Width = btnRE.Width;
                                if (this.btnCC.Visible)
                                {
                                    btnCC.Location = this.picPos2.Location;
                                    btnCC.Size = this.picPos2.Size;
                                }
                                else
                                {
                                    // Without code 36, btnWB stretches to picPos height and moves
                                    // to picWB; with it, btnWB moves to picPos2 and keeps its
                                    // height.
                                    if (barKomplett == false)
                                    {
                                        btnWB.Height = picPos.Height;
                                        btnWB.Location = this.picWB.Location;
                                    }
                                    else
                                    {
                                        btnWB.Location = this.picPos2.Location;
                                    }
                                }
                                btnWB.Image = null;
                                btnZwBon.Size = picPos.Size;
                                btnZwBon.Location = this.picPos.Location;
                            }
                        }
                        else
                        {
                            // With btnCC visible, btnZwBon first returns to the stored
                            // vglBtnZwBonSize and vglBtnZwBonPoint. It is moved to picPos only in
                            // the Wunschbon case, where btnCC takes the picPos2 slot.
                            btnZwBon.Size = vglBtnZwBonSize;
                            btnZwBon.Location = vglBtnZwBonPoint;
                            if (btnWB.Text.Contains("Wunschbon"))
                            {
                                btnWB.Width = btnRE.Width;
                                if (this.btnCC.Visible)
                                {
                                    btnCC.Location = this.picPos2.Location;
                                    btnCC.Size = this.picPos2.Size;
                                }
                                else
                                {
                                    btnWB.Height = picPos.Height;
                                }
                                btnWB.Image = null;
                                btnZwBon.Size = picPos.Size;
                                btnZwBon.Location = this.picPos.Location;
                            }
                        }
                    }
                }
                // Looks up the Karte named in field 32. The first matching row sets aktKarte and
                // the two-line aktKartename; with no match, both keep their earlier values. The
                // value is pasted into the filter text, so a quote in it makes Select throw, which
                // the catch below logs.
                if (clsVariablen.tabKarten != null)
                {
                    DataRow[] ds =
                      clsVariablen.tabKarten.Select("kkurz LIKE '" + KartenZuordnung + "'");
                    pos = 5;
                    if (ds!=null)
                    {
                        if (ds.Length>0)
                        {
                            DataRow dr = ds[0];
                            pos = 6;
                            aktKarte = dr["kkurz"].ToString();
                            aktKartename = dr["kname"].ToString() + Environment.NewLine + dr["kname2"].ToString();
                            pos = 7;
                        }
                    }   
                }
                // The Mwst text is set again here because code 27 may have given btnMwst a
                // ButtonText entry in the loop; this restores the rate from field 35.
                btnMwst.Text = "Mwst: " + arr[35];
                pos = 53;
                // btnKarte shows "Karte" over aktKartename, which may still come from an earlier
                // call if field 32 found no row.
                btnKarte.Text = "Karte" + Environment.NewLine + aktKartename;
                pos = 54;
            }
            catch (NullReferenceException ex)
            {
                // Both handlers only log, including pos; the clsLogException object is created
                // with the exception and workstation and is not kept.
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "InitDisplayButtons NullReferenceExeption", ex.Message + "Position: " + pos.ToString(), "DboxBonieren"));
                clsLogException _le = new clsLogException(ex,clsVariablen.Workstation);
            }
            catch (Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "InitDisplayButtons", ex.Message + "Position: " + pos.ToString(), "DboxBonieren"));
                clsLogException le = new clsLogException(ex,clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// nummer is the zero-based ButtonText index, and Tag stores the one-based code as text.
        /// Example: code 7 gives nummer 6, so the text is ButtonText[6] and the Tag is "7". The
        /// button is made visible and enabled whatever its earlier state.
        /// </summary>
        private void SetButtonText(Button btn, int nummer)
        {
            int n = nummer + 1;

            btn.Visible = true;
            btn.Enabled = true;
            btn.Text = ButtonText[nummer];
            btn.Tag = n.ToString();
        }
      
        #endregion

        #region Layout
        /// <summary>
        /// Rebuilds pnSparten with the tabKarten rows of karte, marks one sparte in red, fills
        /// hashproSp and requests its prices. previous = true forces a rebuild even when aktKarte
        /// has not changed.
        /// </summary>
        private void DisplaySparten(string karte, bool previous)
        {
            // The counters for fixed Beilagen start again from zero on every call, even when the
            // method returns early below.
            GrenzMengeFixeBeilagen= 0;
            FixeBeilagenAktiv = false;
            vglMengeFixeBeilagen = 0;
            hashproSp = new Hashtable();
            
            int x = 0;
            int y = 0;
            int height = 50;
            int width = 65;
            // In Vollbild the sizes are scaled and truncated. Example: scaleX 1.5 turns width 65
            // into 97.
            if (_MKD.KasseDaten.Vollbild)
            {
                height = (int)(height * scaleY);
                width = (int)(width * scaleX);
            }
            // The skip test compares aktKarte, not the karte argument. When aktKarte equals the
            // last Karte shown and previous is false, the method clears isLoading and returns
            // before the try, so the layout is never suspended.
            if (aktKarte != vglaktKarte)
            {
                vglaktKarte = aktKarte;
            }
            else
            {
                if (previous == false) 
                {
                    isLoading = false;
                    return;
                }

            }

            int j = 0;
            // k is the last zero-based column. A new row starts once j exceeds 7, so each row
            // holds 8 buttons; the 9th button goes to x = 0, y = height.
            int k = 7; ;
            string sparte = string.Empty;
            
            try
            {
                this.SuspendLayout();
                // Disposing a child removes it from the collection, hence the backward loop.
                // pnBeilKarte is kept alive, dropped by Clear and added back after the new
                // buttons.
                for (int i = pnSparten.Controls.Count - 1; i >= 0; i--)
                    if (pnSparten.Controls[i] != pnBeilKarte) pnSparten.Controls[i].Dispose();
                pnSparten.Controls.Clear();

                DataRow[] dr =
                 clsVariablen.tabKarten.Select("kkurz LIKE '" + karte + "'");

                // Matches the text of a row whose spname and spname2 are both empty. Such rows
                // with an empty spkurz are skipped before x and j advance, so they leave no gap.
                string withoutValueButton = "\r\n";
                foreach (DataRow dr2 in dr)
                {

                    if (j > k)
                    {
                        y = y + height;
                        x = 0;
                        j = 0;
                    }
                    Button buttonsp = new Button();

                    buttonsp.Location = new Point(x, y);
                    buttonsp.Text = dr2["spname"].ToString() + Environment.NewLine + dr2["spname2"].ToString();
                    buttonsp.Tag = dr2["spkurz"].ToString();

                    if (string.IsNullOrEmpty(buttonsp.Tag.ToString()) && buttonsp.Text == withoutValueButton)
                    {
                        continue;
                    }

                    // hashproSp maps spkurz to beilpsp; for a duplicate spkurz the first row's
                    // value stays.
                    if (!hashproSp.Contains(dr2["spkurz"].ToString()))
                        hashproSp.Add(dr2["spkurz"].ToString(),dr2["beilpsp"].ToString());
                    buttonsp.Height = height;
                    buttonsp.Width = width;
                    // Each button gets its own Font; the size 10 × scaleFont is truncated, so 1.25
                    // gives 12.
                    buttonsp.Font = new Font("Sans Serif", (int)(10 * scaleFont), FontStyle.Regular);
                    buttonsp.BackColor = this.KartenBackColor;
                    buttonsp.ForeColor = this.KartenForeColor;
                    buttonsp.Click += new EventHandler(bsparte_Click);

                    x = x + width + 1;

                    // With MerkeKartenzuordnung on and a remembered letzterUntergruppenButton,
                    // only the row whose spkurz equals that button's Tag is selected, and the
                    // reference is cleared so it is used once. Rows before the match stay
                    // unselected. If nothing matches, sparte stays empty and the reference is
                    // kept.
                    if (letzterUntergruppenButton != null && clsVariablen.MerkeKartenzuordnung)
                    {
                        if (dr2["spkurz"].ToString() == letzterUntergruppenButton.Tag.ToString())
                        {
                            sparte = dr2["spkurz"].ToString();
                            buttonsp.BackColor = Color.Red;
                            letzterSpartenButton = buttonsp;
                            letzterSpartenButtonBeil = buttonsp;
                            if (hashproSp.ContainsKey(sparte))
                                beilproSparte = hashproSp[sparte].ToString();
                            else
                                beilproSparte = string.Empty;
                            letzterUntergruppenButton = null;
                        }
                    }
                    else
                    {
                        // Otherwise the first row placed becomes the selected sparte; later rows
                        // see a non-empty sparte and stay in the Karte colours.
                        if (string.IsNullOrEmpty(sparte))
                        {
                            sparte = dr2["spkurz"].ToString();
                            buttonsp.BackColor = Color.Red;
                            letzterSpartenButton = buttonsp;
                            letzterSpartenButtonBeil = buttonsp;
                            if (hashproSp.ContainsKey(sparte))
                                beilproSparte = hashproSp[sparte].ToString();
                            else
                                beilproSparte = string.Empty;
                        }                        
                    }

                    j++;

                    pnSparten.Controls.Add(buttonsp);
                }
                // When bounds have been saved, the kept pnBeilKarte and the two buttons are put
                // back to them before the panel is re-added.
                if (isSizeSaved)
                {
                    pnBeilKarte.Size = SizeOfPanelBeilKarte;
                    pnBeilKarte.Location = LocationOfPanelBeilKarte;
                    btnKarte.Size = SizeOfbtnKarte;
                    btnKarte.Location = LocationOfbtnKarte;
                    btnBeilagen.Size = SizeOfbtnBeilagen;
                    btnBeilagen.Location = LocationOfbtnBeilage;
                }
                pnSparten.Controls.Add(pnBeilKarte);

                // arSparteDisp records the selected sparte; it is empty if no row was selected.
                arSparteDisp = sparte;

                // NotRefreshPreis suppresses the request. Otherwise isPreiseRefreshAktiv is set
                // before "PREISE?" is written for the selected sparte and the workstation _MKD.WS.
                if (!NotRefreshPreis)
                {

                    isPreiseRefreshAktiv = true;
                    KassePelrivexFilePCOM.WriteKasseFile("PREISE?", sparte, _MKD.WS);
                }
            }
            catch (Exception ex)
            {
                // A failure is logged, shown in a message box and passed to clsLogException. The
                // panel may be left half built, but the finally block still resumes the layout.
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(ex, "DisplaySparten", ex.Message, "DboxBonieren"));
                MessageBox.Show(ex.Message + "DisplaySparten");
                clsLogException le = new clsLogException(ex,clsVariablen.Workstation);
            }
            finally
            {
                this.ResumeLayout();
            }
        }

        /// <summary>
        /// Replaces pnSparten with the tabSubSparten rows of karte and hauptsparte, followed by a
        /// "Zurück" button tagged PREVIOUS, all routed to bsparte_Click. Unlike DisplaySparten, it
        /// has no unchanged-Karte shortcut and no layout suspension, and it always sends the price
        /// request.
        /// </summary>
        private void DisplaySubSparten(string karte, string hauptsparte)
        {
            int x = 0;
            int y = 0;
            int height = 50;
            int width = 65;
            if (_MKD.KasseDaten.Vollbild)
            {
                height = (int)(height * scaleY);
                width = (int)(width * scaleX);
            }

            GrenzMengeFixeBeilagen = 0;
            FixeBeilagenAktiv = false;
            vglMengeFixeBeilagen = 0;

            Color farbeSparte = Color.Cyan;
            Color farbeLetzteSparte = Color.GreenYellow;
            if (!_MKD.KasseDaten.UseHardColor) farbeSparte = Color.PaleTurquoise;
            int j = 0;
            int k = 7; ;
            string lastSparte = string.Empty;

            // One Font object is shared by every button built in this call.
            Font f = new Font("Arial", 9, FontStyle.Regular);
            hashproUSp = new Hashtable();
            
            try
            {
                for (int i = pnSparten.Controls.Count - 1; i >= 0; i--)
                    if (pnSparten.Controls[i] != pnBeilKarte) pnSparten.Controls[i].Dispose();
                pnSparten.Controls.Clear();

                // Both values are pasted into the filter text, so LIKE matches them literally
                // unless they contain wildcard characters.
                DataRow[] dr = clsVariablen.tabSubSparten.Select("kkurz LIKE '" + karte + "' AND sparte LIKE '" + hauptsparte + "' ");
                foreach (DataRow dr2 in dr)
                {
                    if (j > k)
                    {
                        y = y + height;
                        x = 0;
                        j = 0;
                    }
                    Button button = new Button();
                    AddButtonToPanel(button, dr2["subname"].ToString(), dr2["subname2"].ToString(), dr2["subsp"].ToString(), x, y, height, width, f, KartenBackColor, KartenForeColor);
                    // hashproUSp maps subsp to beilpusp; the first row wins for a duplicate subsp.
                    if (!hashproUSp.Contains(dr2["subsp"].ToString()))
                        hashproUSp.Add(dr2["subsp"].ToString(), dr2["beilpusp"].ToString());
                    button.Click += new EventHandler(bsparte_Click);
                    x = x + width + 1;
                    // The first row becomes the selected sub-sparte in red, with its trimmed
                    // beilpusp as beilproSparte. letzterSpartenButtonBeil is not set here.
                    if (string.IsNullOrEmpty(lastSparte))
                    {
                        lastSparte = dr2["subsp"].ToString();
                        letzterSpartenButton = button;
                        beilproSparte = dr2["beilpusp"].ToString().Trim();
                        button.BackColor = Color.Red;
                    }

                    j++;
                    pnSparten.Controls.Add(button);
                }
                // The back button wraps at j > 5, not j > 7. Example: with 14 rows, the second row
                // holds 6 buttons, so "Zurück" starts a third row at x = 0.
                if (j > 5)
                {
                    y = y + height;
                    x = 0;
                    j = 0;
                }
                Button buttonback = new Button();
                AddButtonToPanel(buttonback, "Zurück", String.Empty, "PREVIOUS", x, y, height, width, f, KartenBackColor, KartenForeColor);
                buttonback.Click += new EventHandler(bsparte_Click);
                x = x + width + 1;
                j++;

                pnSparten.Controls.Add(buttonback);

                if (isSizeSaved)
                {
                    pnBeilKarte.Size = SizeOfPanelBeilKarte;
                    pnBeilKarte.Location = LocationOfPanelBeilKarte;
                    btnKarte.Size = SizeOfbtnKarte;
                    btnKarte.Location = LocationOfbtnKarte;
                    btnBeilagen.Size = SizeOfbtnBeilagen;
                    btnBeilagen.Location = LocationOfbtnBeilage;
                }
                pnSparten.Controls.Add(pnBeilKarte);

                // The request is written even when no row matched, in which case lastSparte is
                // empty.
                isPreiseRefreshAktiv = true;
                arSparteDisp = lastSparte;
                KassePelrivexFilePCOM.WriteKasseFile("PREISE?", lastSparte, _MKD.WS);



            }
            catch (Exception ex)
            {
                // Errors are shown and passed to clsLogException but not written through WriteLog.
                MessageBox.Show(ex.Message + " DisplaySubSparten");
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }

        }

        /// <summary>
        /// Sets only position, two-line text, Tag, style, size, font and colours; the caller adds
        /// the button to the panel and wires its Click.
        /// </summary>
        private void AddButtonToPanel(Button b, string name, string name2, string tag, int xpos, int ypos, int height, int width, Font f, Color c, Color fore)
        {

            b.Location = new Point(xpos, ypos);
            b.Text = name + Environment.NewLine + name2;
            b.Tag = tag;
            b.FlatStyle = FlatStyle.Popup;
            b.Height = height;
            b.Width = width;
            b.Font = f;
            b.BackColor = c;
            b.ForeColor = fore;
        }

        /// <summary>
        /// Returns whether tabSubSparten has rows for karte and hauptsparte, and stores hauptsparte
        /// in aktHauptSparte on true or clears it on false. On an exception it shows a message,
        /// returns false and leaves aktHauptSparte unchanged.
        /// </summary>
        private bool CheckSubSparten(string karte, string hauptsparte)
        {
            try
            {
                DataRow[] dr = clsVariablen.tabSubSparten.Select("kkurz LIKE '" + karte + "' AND sparte LIKE '" + hauptsparte + "' ");
                if (dr.GetLength(0) > 0)
                {
                    aktHauptSparte = hauptsparte;
                    return true;
                }

                else
                {
                    aktHauptSparte = string.Empty;
                    return false;
                }
            }
            catch (Exception ex)
            {
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("CheckSubSparten " + ex.Message);
                return false;
            }



        }

        /// <summary>
        /// Fills pnArtikel with the tabArtikel rows of sparte, one SBButton each. Page size and
        /// button size depend on the row count, and nextsite continues after lastIndex with a back
        /// button. aktSparte is set first, so it changes even if the build fails.
        /// </summary>
        private void DisplayArtikel(string sparte, bool nextsite)
        {

            aktSparte = sparte;

            int x = 0;
            int y = 0;
            int height = 113;
            int width = 105;
            // ekfaktor is matched against the art column: 'E' rows for the tiFassung table, 'V'
            // rows otherwise.
            string ekfaktor = "V";
            if (tiFassung) ekfaktor = "E";

            int j = 0;
            int k = 0;
            int index = 0;
            var artikelLagerarray = 0;
            bool nextSiteButtonPressed = false;
            Font buttonFont = new Font("Sans Serif", (int)(12 * scaleFont), FontStyle.Bold);
            int maxspalten = 4;
            Color backcolor = Color.LightYellow;
            try
            {
                this.SuspendLayout();
                // Disposing a control removes it from pnArtikel.Controls, so the loop ends once
                // the panel is empty. Each button's font is disposed too unless it is the panel's
                // own, since every call creates new Font objects.
                while (pnArtikel.Controls.Count > 0)
                {
                    Control alterButton = pnArtikel.Controls[0];
                    Font alterFont = alterButton.Font;
                    alterButton.Dispose();
                    if (alterFont != pnArtikel.Font) alterFont.Dispose();
                }
                pnArtikel.Controls.Clear();

                DataRow[] dr;

                // A next page selects only rows whose index is above lastIndex, which was left by
                // the previous call.
                if (nextsite)
                {

                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        dr =
                         clsVariablen.tabArtikel.Select("art LIKE '" + ekfaktor + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());
                    }
                    else
                        dr =
                         clsVariablen.tabArtikel.Select("art LIKE '" + ekfaktor + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());

                    // Stock values from Daten2 start at field 71 on a next page, following the 71
                    // slots of the first page.
                    artikelLagerarray = 71;

                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        dr =
                         clsVariablen.tabArtikel.Select("art LIKE '" + ekfaktor + "' AND sparte LIKE '" + sparte + "'");
                    }
                    else
                    {
                        dr =
                        clsVariablen.tabArtikel.Select("art LIKE '" + ekfaktor + "' AND sparte LIKE '" + sparte + "'");
                    }
                }
                // The count includes rows with farbe 0, which are placed hidden, so they still
                // influence the layout. On a next page one is added for the back button.
                int countArtikel = dr.GetLength(0);
                double f_norm = 9;
                double f_bold = 10;
                double f_smal = 11;
                if (nextsite) countArtikel = countArtikel + 1;
                // Columns are maxspalten + 1 because a row wraps when j > maxspalten. Up to 25
                // rows: 5 columns of 105×113; 26–36: 6 columns of 88×96; 37–49: 7 of 75×82; 50–56:
                // 7 of 75×71; over 56 or any next page: 8 of 65×64. Example: 40 rows give 7
                // columns and 6 rows.
                if (countArtikel > 56 | nextsite)
                {
                    width = 65;
                    height = 64;
                    maxspalten = 7;
                    buttonFont = new Font("Sans Serif", (int)(f_norm * scaleFont), FontStyle.Regular);
                }
                else
                {
                    if (countArtikel > 36 && countArtikel <= 49)
                    {
                        width = 75;
                        height = 82;
                        maxspalten = 6;
                        buttonFont = new Font("Sans Serif", (int)(f_bold * scaleFont), FontStyle.Bold);
                    }
                    if (countArtikel > 25 && countArtikel <= 36)
                    {
                        width = 88;
                        height = 96;
                        maxspalten = 5;
                        buttonFont = new Font("Sans Serif", (int)(f_smal * scaleFont), FontStyle.Bold);
                    }
                    if (countArtikel > 49 && countArtikel <= 56)
                    {
                        width = 75;
                        height = 71;
                        maxspalten = 6;
                        buttonFont = new Font("Sans Serif", (int)(f_bold * scaleFont), FontStyle.Bold);
                    }

                    if (nextsite)
                    {
                        width = 65;
                        height = 64;
                        maxspalten = 7;
                        buttonFont = new Font("Sans Serif", (int)(f_norm * scaleFont), FontStyle.Bold);
                    }
                }
                // Vollbild scaling comes after the size is chosen, so it applies to every size
                // class.
                if (_MKD.KasseDaten.Vollbild)
                {
                    height = (int)(height * scaleY);
                    width = (int)(width * scaleX);
                }

                // Daten2 is read by artikelLagerarray, one field per placed slot in order, hidden
                // slots included.
                string[] arr = _MKD.KasseDaten.Daten2.Split('|');

                foreach (DataRow dr2 in dr)
                {
                    if (j > maxspalten)
                    {
                        y = y + height;
                        x = 0;
                        j = 0;
                    }

                    Sysbytes.ControlLibrary.SBButton button = new Sysbytes.ControlLibrary.SBButton();
                    if (clsVariablen.isWeakProcessor)
                    {
                        button.RoundedCorners = false;
                        button.ShowFocusCue = false;
                    }

                    // k counts placed slots. The 72nd row (k = 71) becomes the NEXTSITE button,
                    // and the loop breaks after adding it. Example: with index 1..100 returned in
                    // order, the first page shows 1..71 and lastIndex becomes 71, so the next page
                    // begins with index 72.
                    if (k > 70)
                    {
                        button.Location = new Point(x, y);
                        button.Text = "-->>";
                        button.Tag = "NEXTSITE";
                        button.Height = height;
                        button.Width = width;
                        button.Font = buttonFont;
                        button.BackColor = Color.Red;
                        nextSiteButtonPressed = true;
                    }
                    else
                    {
                        string einheit = string.Empty;

                        // The tiFassung table shows the row's einheit. Otherwise a positive Daten2
                        // value is shown formatted, zero or a negative value shows nothing, and a
                        // bad or missing field shows "0".
                        if (tiFassung)
                        {
                            einheit = dr2["einheit"].ToString();
                        }
                        else
                        {
                            try
                            {
                                if (double.Parse(arr[artikelLagerarray]) > 0) einheit = clsHelpFunc.GetFormatedDouble2(arr[artikelLagerarray]);
                            }
                            catch
                            {
                                einheit = "0";
                            }
                        }

                        button.Location = new Point(x, y);

                        string strArtikelBezeichung = dr2["arbez"].ToString();
                        // arzeile2 and arzeile3 are one-based positions where the text is split
                        // into lines. A position beyond the text length counts as 0.
                        int iBezAb1 = int.Parse(dr2["arzeile2"].ToString());
                        int iBezAb2 = int.Parse(dr2["arzeile3"].ToString());
                        if (strArtikelBezeichung.Length < iBezAb1) iBezAb1 = 0;
                        if (strArtikelBezeichung.Length < iBezAb2) iBezAb2 = 0;

                        // The second split is dropped when there is no first split or when it does
                        // not come after the first, so "2, 2" leaves only one split.
                        if ((iBezAb1 == 0 && iBezAb2 > 0) || iBezAb2 <= iBezAb1)
                        {
                            iBezAb2 = 0;
                        }
                        if (iBezAb1 == 0 && iBezAb2 == 0)
                        {
                            button.Text = dr2["arbez"].ToString().Trim() + Environment.NewLine + einheit;
                        }

                        else
                        {
                            if (iBezAb1 > 0 && iBezAb2 == 0)
                            {
                                // Example: "Apfelsaft groß" with arzeile2 = 10 gives "Apfelsaft"
                                // over "groß" over einheit.
                                button.Text = dr2["arbez"].ToString().Substring(0, iBezAb1-1).Trim() + Environment.NewLine + dr2["arbez"].ToString().Substring(iBezAb1-1).Trim() + Environment.NewLine + einheit;
                            }
                            else
                            {
                                // Example: "ABCDEFGH" with splits 4 and 7 gives S1 = "ABC", S2 =
                                // Substring(3, 3) = "DEF", S3 = "GH".
                                int L2Cut = iBezAb2 - iBezAb1;
                                string S1 = dr2["arbez"].ToString().Substring(0, iBezAb1 - 1).Trim();
                                string S2 = dr2["arbez"].ToString().Substring(iBezAb1 - 1, L2Cut).Trim();
                                string S3 = dr2["arbez"].ToString().Substring(iBezAb2 - 1).Trim();
                                button.Text = S1.Trim() + Environment.NewLine + S2.Trim() + Environment.NewLine + S3.Trim() + Environment.NewLine + einheit;
                            }
                        }

                        // The Tag carries arnr for the article handlers, while lastIndex follows
                        // the index of the last article placed.
                        button.Tag = dr2["arnr"].ToString();
                        button.Height = height;
                        button.Width = width;
                        button.Font = buttonFont;
                        button.BackColor = Color.Cyan;

                        lastIndex = int.Parse(dr2["index"].ToString());
                    }
                    // farbe 0 hides an article slot and clears its text, but the slot is still
                    // added and still takes a grid position, so the grid shows a gap.
                    int farbindex = int.Parse(dr2["farbe"].ToString());
                    if (farbindex == 0 && !nextSiteButtonPressed)
                    {
                        button.Text = String.Empty;
                        button.Visible = false;
                    }
                    else
                    {
                        // In bPgm mode the button shows an icon for pgm = "1" and appends " / n"
                        // for a positive pgmsort.
                        if (bPgm)
                        {
                            
                            if (dr2["pgm"].ToString() == "1")
                                button.Image = KassePelrivexBoniersystem.Properties.Resources.RUN_icon_16;
                            if (int.Parse(dr2["pgmsort"].ToString()) > 0)
                            {
                                button.Text = button.Text + " / " + dr2["pgmsort"].ToString();
                            }
                        }
                    }
                    // The NEXTSITE button also takes its colours and any pgm marks from the row it
                    // stands in for. The red set above is overwritten here. On a row with colour 0
                    // it stays red, visible and clickable.
                    KassePelrivexFarben farben = (farbindex == 0 && nextSiteButtonPressed) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(farbindex);
                    button.BackColor = farben.BackColor;
                    button.ForeColor = farben.ForeColor;

                    // Both gradient colours and the glow use the back colour, and the highlight is
                    // turned off on weak processors.
                    button.DefaultStyle.BackColor1 = farben.BackColor;
                    button.DefaultStyle.BackColor2 = farben.BackColor;
                    button.DefaultStyle.GlowColor = farben.BackColor;
                    if (clsVariablen.isWeakProcessor)
                        button.DefaultStyle.HightLightOpacity1 = 0;
                    else
                        button.DefaultStyle.HightLightOpacity1 = 200;
                    button.DefaultStyle.HightLightOpacity2 = 0;
                    button.DefaultStyle.TextColor = farben.ForeColor;
                    button.DefaultStyle.Font = buttonFont;
                    // Hover uses the same style settings, so the button looks the same under the
                    // mouse.
                    button.MouseOverStyle = button.DefaultStyle;


                    // Only visible articles and the NEXTSITE button get handlers; hidden slots
                    // react to nothing.
                    if (farbindex != 0 || nextSiteButtonPressed)
                    {

                        button.Click += new EventHandler(bArtikel_Click);
                        button.DoubleClick += new EventHandler(bArtikel_DoubleClick);
                        button.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        button.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        button.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                    }
                    x = x + width + 1;
                    j++;
                    k++;
                    // artikelLagerarray advances for every slot, hidden ones included, so Daten2
                    // field n belongs to the nth slot on the page.
                    artikelLagerarray++;
                    pnArtikel.Controls.Add(button);

                    if (nextSiteButtonPressed)
                    {
                        break;
                    }
                }
                // On a next page a back button tagged PREVIOUSSITE follows the last slot, wrapping
                // the row first if needed. It gets only a Click handler.
                if (nextsite)
                {
                    if (j > maxspalten)
                    {
                        y = y + height;
                        x = 0;
                        j = 0;
                    }
                    Sysbytes.ControlLibrary.SBButton button = new Sysbytes.ControlLibrary.SBButton();
                    button.Location = new Point(x, y);
                    button.Text = "<<--";
                    button.Tag = "PREVIOUSSITE";
                    button.Height = height;
                    button.Width = width;
                    button.Font = buttonFont;
                    button.BackColor = Color.Red;
                    button.Click += new EventHandler(bArtikel_Click);
                    nextSiteButtonPressed = true;
                    pnArtikel.Controls.Add(button);
                }

            }
            catch (Exception ex)
            {
                // Failures are only passed to clsLogException, without a message box. pnArtikel
                // keeps the buttons added so far, and the layout still resumes in the finally
                // block.
                clsLogException le = new clsLogException(ex, clsVariablen.Workstation);
            }
            finally
            {
                this.ResumeLayout();
            }

        }

        #endregion
    }
}
