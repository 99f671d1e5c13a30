/*
 * Redraws the list of booked articles from the pipe-separated records in
 * KasseDaten.ListeBonierteArtikel. From those records it also sets the table number, the running
 * total and a second total, and it picks the selected row from the storno, edit and collect flags.
 * It builds the records sent through KassePelrivexFilePCOM.WriteKasseFile for a booking or a
 * function button, and it opens the modal sub-dialogs for discount, scale, chip reader, counters,
 * product info and line editing. Most dialog openers first stop the keyboard hook and disable the
 * tmTg timer, and the chip dialogs also stop the card reader named by a one-letter code. Shared
 * fields such as hashTiPos, iPosIndex, isStornoAktiv and bNoPollingKey link the list refresh, the
 * booking writer, the button handlers and the edit view.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Drawing;
using System.Printing;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using klak;
using KlikModifier;
using KlikPollingReader;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinProgressBar;
using Klik.Windows.Forms.SizeLib.v3;
using LarcomAndYoung.Windows.Forms.ReSize;
using MaskeEFTPepper;
using MaskeFidelio;
using MaskeIFKaufmann;
using MaskePelrivexGatWriter;
using Pelrivex.KartenKasse;
using PelrivexLog;
using PelrivexPipesDll;
using PelrivexProtocol;
using PelrivexTsse.Neu;
using PelrivexWinFormControls;
using Neuron.Listener;
using NFCReader;
using Ordercard;
using POS_AERES;
using Muenzbox;
using GALVONIA.WaiterKey;
using Oc.MelChipLog;
using OrdercardQot;
using Sysbytes.Framework.Controls;
using Tischplan;
using LogForm = Pelrivex.KartenKasse.LogForm;
using LogEntry = Pelrivex.KartenKasse.LogEntry;
using Reservierung;
using KassePelrivexBoniersystem.Forms;
using Pervasive.Data.SqlClient;
using KassenModifier;
using System.Data;
using System.Windows.Forms.VisualStyles;
using Infragistics.Win;
using KellnerSchluessel;
using KellnerSchluessel.libs;
using KellnerSchluessel.libs.Entity;
using MaskePelrivexGatWriter.Model;
using MaskePelrivexGatWriter.Service;
using Newtonsoft.Json;
using Newtonsoft.Json.Bson;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH : Form
    {

        #region Methoden

        /// <summary>
        /// Rebuilds lstPositionen from KasseDaten.ListeBonierteArtikel: one row per article record,
        /// and the table label from each TINR record. With isEditAktiv true the row at iPosIndex
        /// stays selected and bNoPollingKey is left alone; with false, key polling may resume when
        /// the lock is active. Errors are logged, not thrown. The finally block restores layout,
        /// scrolling and the column 1 header every time, including after the early returns on an
        /// empty list.
        /// </summary>
        private void RefreshBonierteArtikel(bool isEditAktiv)
        {
            string vorzeich, name;
            double menge;
            int zl, platz;
            string bedienerNr;
            double betrag = 0;
            double altenBetrag = 0;
            string vorzBetrag = "+";
            string vorzAlkomat = "+";
            double betragSum = 0;

            // Value for the column 1 header when non-zero. It is read from fields 16 and 17 of the
            // last record that has more than 16 fields, negated for sign "-".
            double dAlkomatWert = 0;
            string alkoholAuswahl;
            string tsBonsortierung = string.Empty;
            string bonsort = string.Empty;
            // Sign of alkValue. Like vorzBetrag and betragSum, it is overwritten by every article
            // record, so the totals shown come from the last article record in the list.
            string kellnerkennung = "+";
            double alkValue = 0;
            bool isRed = false;
            int testvar = 0;

            // Rebuilt on every refresh from the records' position field. WriteBonierungToCode
            // looks up aktTiPos in it.
            hashTiPos.Clear();
            try
            {
                #region Spaltenbreite

                // Large rows hide columns 2, 7 and 8 by giving them width 0 and switch scrolling
                // off. The finally block restores scrolling from clsVariablen.ScrollableListView.
                if (_MKD.KasseDaten.BonierzeilenGroß)
                {
                    lstPositionen.Scrollable = false;
                    if (lstPositionen.Columns.Count > 7)
                    {
                        lstPositionen.Columns[7].Width = 0;
                    }
                    if (lstPositionen.Columns.Count > 8) lstPositionen.Columns[8].Width = 0;
                    lstPositionen.Columns[2].Width = 0;
                    lstPositionen.Invalidate();
                }
                else
                {
                    // Without discount mode, column 7 (discount) is hidden. With it, columns 7 and
                    // 8 get 40 and 50 pixels scaled by scaleX, e.g. 60 and 75 at scaleX 1.5. A
                    // missing column only lands in the local catch.
                    if (!rabattAktiv)
                    {
                        testvar = 11;
                        try
                        {
                            if (lstPositionen.Columns.Count > 7)
                            {
                                lstPositionen.Columns[7].Width = 0;
                            }
                        }
                        catch
                        {
                            testvar = 111;
                        }
                    }
                    else
                    {
                        testvar = 12;
                        try
                        {
                            lstPositionen.Columns[7].Width = (int) (40*scaleX);
                            lstPositionen.Columns[8].Width = (int) (50*scaleX);
                        }
                        catch
                        {
                            testvar = 112;
                        }
                    }
                }

                #endregion

                testvar = 10;
                // The total is set to the zero text first, so a list that returns early below
                // shows a zeroed total.
                lblSuTisch.Text = clsVariablen.SetToNull2NachKomma;

                // BeginUpdate and SuspendLayout are matched by EndUpdate and ResumeLayout in
                // finally, which also runs after the two returns that follow.
                lstPositionen.BeginUpdate();
                lstPositionen.SuspendLayout();
                lstPositionen.Items.Clear();
                if (_MKD.KasseDaten.ListeBonierteArtikel == null) return;
                if (_MKD.KasseDaten.ListeBonierteArtikel.Count == 0) return;

                // Whenever there is at least one record, a red VAT button goes back to its normal
                // colour and the text "Mwst: 1".
                if (btnMwst.BackColor == Color.Red)
                {
                    btnMwst.BackColor = vglButtonColor;
                    btnMwst.Text = "Mwst: 1";
                }

                if (_MKD.KasseDaten.ListeBonierteArtikel.Count == 0) lstPositionen.Columns[1].Text = "Me";

                var sTIPOS = "00000";

                foreach (string s in _MKD.KasseDaten.ListeBonierteArtikel)
                {
                    // Fields by index: 0 key, 1 name, 2 sign, 3 quantity in thousandths, 4 zl, 5
                    // platz, 6 operator, 7 and 14 amounts in cents, 8 nachz, 9 discount in cents,
                    // 11 sign and 12 total in cents, 13 position, 15 number. Fields 16 and 17 are
                    // read only when there are more than 16 fields, and 18 to 20 only when there
                    // are more than 18. A non-numeric value throws and ends the whole refresh in
                    // the outer catch.
                    string[] arrBonPos = s.Split('|');

                    if (arrBonPos[0].Contains("TINR")) //Tischnummer
                    {
                        // The table number is stored in hundredths: "1205" gives 12.05.
                        decimal tiNr = Math.Round(decimal.Parse(arrBonPos[1])/100, 2);
                        lblTischnummer.Text = string.Format("{0:F2}", tiNr);
                    }
                    else
                    {
                        var artKey = arrBonPos[0];
                        name = arrBonPos[1];
                        // A sign is kept only when the field is "-" after trimming; any other
                        // value shows no sign.
                        if (arrBonPos[2].Trim() == "-") vorzeich = arrBonPos[2]; else vorzeich = "";
                        // Quantities are in thousandths ("2500" gives 2.5) and amounts in cents
                        // ("1250" gives 12.5).
                        menge = double.Parse(arrBonPos[3])/1000;
                        zl = int.Parse(arrBonPos[4]);
                        platz = int.Parse(arrBonPos[5]);
                        bedienerNr = arrBonPos[6];
                        altenBetrag = double.Parse(arrBonPos[7])/100;
                        betrag = double.Parse(arrBonPos[14])/100;

                        var nachz = arrBonPos[8].Trim();
                        var rabatt = double.Parse(arrBonPos[9])/100;
                        var oldBetrag = double.Parse(arrBonPos[10])/100;
                        vorzBetrag = arrBonPos[11];
                        betragSum = double.Parse(arrBonPos[12])/100;

                        if (arrBonPos.Length > 16)
                        {
                            vorzAlkomat = arrBonPos[16].ToString();
                            dAlkomatWert = double.Parse(arrBonPos[17])/1000;
                            if (vorzAlkomat == "-") dAlkomatWert *= -1;
                        }

                        tsBonsortierung = arrBonPos[13];
                        sTIPOS = tsBonsortierung;
                        // Only records whose position differs from "00000" are stored, keyed by
                        // the record's field 0.
                        if (tsBonsortierung != "00000") hashTiPos.Add(artKey, tsBonsortierung);

                        // With Bonsortierung, the bonsort column shows nachz when it is present,
                        // otherwise field 15 as a number, blank for 0. For example, an empty nachz
                        // with "03" gives "3". In both branches alkoholAuswahl is field 15 only
                        // when nachz is not empty, and blank when that number is 0.
                        if (_MKD.KasseDaten.Bonsortierung)
                        {
                            if (!string.IsNullOrEmpty(nachz))
                            {
                                var alk = int.Parse(arrBonPos[15]);
                                if (alk == 0)
                                {
                                    alkoholAuswahl = string.Empty;
                                }
                                else
                                {
                                    alkoholAuswahl = alk.ToString();
                                }
                            }
                            else alkoholAuswahl = string.Empty;

                            if (!string.IsNullOrEmpty(nachz))
                                bonsort = nachz;
                            else
                            {
                                var bs = int.Parse(arrBonPos[15].ToString());
                                if (bs == 0)
                                    bonsort = string.Empty;
                                else
                                    bonsort = bs.ToString();
                            }
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(nachz))
                            {
                                var alk = int.Parse(arrBonPos[15]);
                                if (alk == 0)
                                {
                                    alkoholAuswahl = string.Empty;
                                }
                                else
                                {
                                    alkoholAuswahl = alk.ToString();
                                }
                            }
                            else alkoholAuswahl = string.Empty;
                        }


                        #region Muenzbox

                        // Records with more than 18 fields mark the bonsort cell red when field 18
                        // is "1" and carry a second amount in cents for lblSuTisch2. A "-" in
                        // field 19 also negates dAlkomatWert.
                        if (arrBonPos.Length > 18)
                        {
                            if (arrBonPos[18].Trim() == "1") isRed = true; else isRed = false;
                            kellnerkennung = arrBonPos[19].ToString();
                            alkValue = double.Parse(arrBonPos[20])/100;
                            if (kellnerkennung == "-") dAlkomatWert *= -1;
                        }

                        #endregion
                        // Columns in order: name, signed quantity, zl, platz, operator, amount,
                        // bonsort or nachz, discount, amount, alkoholAuswahl. The Tag holds the
                        // record key.
                        var elem = new ListViewItem(name);
                        elem.Tag = artKey;
                        elem.SubItems.Add((vorzeich + menge.ToString()));
                        elem.SubItems.Add(zl.ToString());
                        elem.SubItems.Add(platz.ToString());
                        elem.SubItems.Add(bedienerNr);

                        // With ShowBetragBoniersystem, column 5 shows field 14 negated for sign
                        // "-", and because betrag itself is negated, column 8 shows the negated
                        // value too. Otherwise column 5 shows field 7.
                        if (clsVariablen.ShowBetragBoniersystem)
                        {
                            if (vorzeich == "-") betrag *= -1;
                            elem.SubItems.Add(clsHelpFunc.FormatDouble2(betrag));
                        }
                        else
                        {
                            elem.SubItems.Add(clsHelpFunc.FormatDouble2(altenBetrag));
                        }
                        ListViewItem.ListViewSubItem subItem = null;
                        if (_MKD.KasseDaten.Bonsortierung)
                        {
                            subItem = elem.SubItems.Add(bonsort);
                        }
                        else subItem = elem.SubItems.Add(nachz);
                        // Colouring a single cell requires UseItemStyleForSubItems to be off; the
                        // "R" tag marks that cell as red.
                        if (isRed)
                        {
                            elem.UseItemStyleForSubItems = false;
                            subItem.BackColor = Color.Red;
                            subItem.Tag = "R";
                        }
                        if (rabatt > 0) elem.SubItems.Add(rabatt.ToString()); else elem.SubItems.Add("");

                        elem.SubItems.Add(clsHelpFunc.FormatDouble2(betrag));
                        elem.SubItems.Add(alkoholAuswahl);

                        lstPositionen.Items.Add(elem);
                        // After each added row, the newest row becomes the first visible one.
                        if (lstPositionen.Items.Count > 0) lstPositionen.TopItem = lstPositionen.Items[lstPositionen.Items.Count - 1];
                    }
                }

          

                #region Anblick bestimmen

                // Taken from the last article record: sign "-" with total "1250" shows -12.5 in
                // red; any other sign shows green.
                if (vorzBetrag == "-")
                {
                    betragSum *= -1;
                    lblSuTisch.ForeColor = Color.Red;
                }
                else
                {
                    lblSuTisch.ForeColor = Color.Green;
                }
                if (kellnerkennung == "-")
                {
                    alkValue *= -1;
                    lblSuTisch2.ForeColor = Color.LightSalmon;
                }
                else
                {
                    lblSuTisch2.ForeColor = Color.Black;
                }
                #endregion

                testvar = 13;
                lblSuTisch.Text = clsHelpFunc.FormatDouble2(betragSum);
                
                
                // The second total is shown in brackets only when it is non-zero, and hidden
                // otherwise.
                if (alkValue != 0)
                {
                    lblSuTisch2.Text = "(" + clsHelpFunc.FormatDouble2(alkValue) + ")";
                    lblSuTisch2.Visible = true;
                }
                else
                    lblSuTisch2.Visible = false;


                // Clearing bNoPollingKey lets key polling run again. ShowDboxAenderung sets it
                // while the edit view is open, so it stays set during edit-mode refreshes.
                if (_MKD.KasseDaten.SchlossAktiviert && !isEditAktiv)
                {
                    clsVariablen.bNoPollingKey = false;
                }

                #region Itemselektion ändern

                try
                {
                    // In storno mode the row at iPosIndex stays selected, or the last row when
                    // iPosIndex is -1. If the list has shrunk past iPosIndex, the row before it is
                    // taken and iPosIndex is reset. With 4 rows and iPosIndex 4, row 3 is
                    // selected. This branch returns before the normal path.
                    if (isStornoAktiv)
                    {
                        if (iPosIndex == -1)
                        {
                            testvar = 1;
                            if (lstPositionen.Items.Count > 0)
                            {
                                lstPositionen.Items[lstPositionen.Items.Count - 1].Selected = true;
                            }
                        }
                        else
                        {
                            if (lstPositionen.Items.Count >= (iPosIndex + 1))
                            {
                                testvar = 2;
                                lstPositionen.Items[iPosIndex].Selected = true;
                            }
                            else
                            {
                                int iAnz = iPosIndex - 1;
                                iPosIndex = -1;
                                testvar = 3;
                                lstPositionen.Items[iAnz].Selected = true;
                            }
                        }

                        return;
                    }

                    // In edit mode the row at iPosIndex is selected; an index outside the list
                    // raises, and the catch below logs it.
                    if (isEditAktiv)
                    {
                        testvar = 4;
                        lstPositionen.Items[iPosIndex].Selected = true;
                        return;
                    }

                    // isUpDown, isSammelnAktiv or an index beyond the list reset iPosIndex to -1.
                    // The normal path then selects the last row in every case.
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
                        testvar = 5;
                        lstPositionen.Items[lstPositionen.Items.Count - 1].Selected = true;
                    }
                }
                catch (Exception ex)
                {
                    var log = new clsLogException(ex, clsVariablen.Workstation);
                }


                #endregion
            }
            catch (Exception ex)
            {
                var logE = new clsLogException(ex, clsVariablen.Workstation);
            }
            finally
            {
                // The header shows dAlkomatWert cut to an integer, e.g. -2.75 gives "-2", and "Me"
                // when the value is 0.
                if (dAlkomatWert != 0) lstPositionen.Columns[1].Text = ((int)dAlkomatWert).ToString(); else lstPositionen.Columns[1].Text = "Me";
                
                lstPositionen.ResumeLayout(false);
                lstPositionen.PerformLayout();
                lstPositionen.EndUpdate();
                lstPositionen.Scrollable = clsVariablen.ScrollableListView;
                if (clsVariablen.LogSuTischEinstellung) RefreshSuTisch_Explicit();
            }
        }

        private void txtEingabe_Leave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Puts the input box back into quantity entry: clears the text and the OK label, resets
        /// the null-key flag and allows 20 characters again. ShowDboxRabatt calls it after its
        /// dialog, even when the dialog failed.
        /// </summary>
        private void ResetMengenEingabe()
        {
            isNullPressed = false;
            txtEingabe.Focus();
            txtEingabe.Text = "";
            txtEingabe.MaxLength = 20;
            lblEingabeOK.Text = "";
            eingabeMenge = true;
        }
        
        /// <summary>
        /// Builds a button code: the tag as two digits, then sDel, then the caption with line
        /// breaks turned into spaces. Tag "7" with caption "10\n%" gives "07", sDel, "10 %". A
        /// button without a tag gives an empty string. A non-numeric tag, or a sender that is not a
        /// Button, is logged, shown in a message box and also gives an empty string.
        /// </summary>
        private string GetTextNrButton(object sender)
        {
            try
            {
                var bt = (Button) sender;
                var sTxt = string.Empty;
                if (bt.Tag == null) return string.Empty;
                if (bt.Text.Contains("\n"))
                {
                    sTxt = bt.Text.Replace("\n", " ");
                }
                else
                    sTxt = bt.Text;
                return string.Format("{0:D2}", (int.Parse(bt.Tag.ToString()))) + sDel + sTxt;
            }
            catch (Exception ex)
            {
                var lg = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("GetTextNrButton: " + ex.Message);
                return string.Empty;
            }
        }

        /// <summary>
        /// Same two-digit tag code as GetTextNrButton but without the caption: tag "5" gives "05".
        /// Errors are only logged and give an empty string.
        /// </summary>
        private string GetOnlyNrButton(object sender)
        {
            try
            {
                var bt = (Button) sender;
                if (bt.Tag == null) return string.Empty;
                return string.Format("{0:D2}", (int.Parse(bt.Tag.ToString())));
            }
            catch (Exception ex)
            {
                var lg = new clsLogException(ex, clsVariablen.Workstation);
                return string.Empty;
            }
        }

        /// <summary>
        /// Stores the resizer's scale factors in the form's fields and in clsVariablen. scaleX
        /// later sizes the discount columns in RefreshBonierteArtikel.
        /// </summary>
        private void slResizer1_AfterResize(object sender, AfterResizeEventArgs e)
        {
            scaleFont = e.FontScale;
            scaleX = e.XScale;
            scaleY = e.YScale;
            clsVariablen.XScale = e.XScale;
            clsVariablen.YScale = e.YScale;
        }

        /// <summary>
        /// Writes a BONIERUNG record made of sign, quantity as eight digits, article number, price
        /// as seven digits, position and sparte, joined by sDel. Quantity 1500 and price 250 give
        /// "00001500" and "0000250". The position is aktTiPos, unless hashTiPos (filled by
        /// RefreshBonierteArtikel) has an entry for it, in which case the stored position is used.
        /// isBonierungAktiv is set before the write.
        /// </summary>
        private void WriteBonierungToCode(string vorz, int menge, string arnr, string sparte, int preis)
        {
            string tiPos = aktTiPos;
            isBonierungAktiv = true;
            if (hashTiPos.Count > 0)
            {
                if (hashTiPos.ContainsKey(aktTiPos))
                {
                    tiPos = hashTiPos[aktTiPos].ToString();
                }
            }
            string data = vorz + sDel + string.Format("{0:D8}", menge) + sDel + arnr + sDel +
                          string.Format("{0:D7}", preis) + sDel + tiPos + sDel + sparte;
            KassePelrivexFilePCOM.WriteKasseFile("BONIERUNG", data, _MKD.WS);
        }
        
        /// <summary>
        /// Writes the same record as the overload above, with einfg appended as a seventh field.
        /// </summary>
        private void WriteBonierungToCode(string vorz, int menge, string arnr, string sparte, string einfg, int preis)
        {
            string tiPos = aktTiPos;
            isBonierungAktiv = true;
            if (hashTiPos.Count > 0)
            {
                if (hashTiPos.ContainsKey(aktTiPos))
                {
                    tiPos = hashTiPos[aktTiPos].ToString();
                }
            }
            string data = vorz + sDel + string.Format("{0:D8}", menge) + sDel + arnr + sDel +
                          string.Format("{0:D7}", preis) + sDel + tiPos + sDel + sparte + sDel + einfg;
            KassePelrivexFilePCOM.WriteKasseFile("BONIERUNG", data, _MKD.WS);
        }
        
        /// <summary>
        /// Returns the first selected row as a 1-based two-digit number, e.g. "03" for the third
        /// row, or "00" when nothing is selected.
        /// </summary>
        private string GetZeilenummer()
        {
            try
            {
                int iPosIndex = (lstPositionen.SelectedItems[0].Index) + 1;
                return string.Format("{0:D2}", iPosIndex);
            }
            catch (Exception)
            {
                return "00";
            }
        }

        #region Button Click
        /// <summary>
        /// Acts only when no storno is pending and a row is selected. It sets isStornoAktiv, so the
        /// next refresh keeps the chosen row selected, and sends PBTXTNR plus the button code
        /// together with the row number. Clicks made while isStornoAktiv is set send nothing.
        /// </summary>
        private void btnRabatt_Click(object sender, EventArgs e)
        {
            try
            {
                if (!isStornoAktiv)
                {
                    if (lstPositionen.SelectedItems.Count > 0)
                    {
                        isStornoAktiv = true;
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), GetZeilenummer(), _MKD.WS);
                    }
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("btnRabatt_Click " + ex.Message);
            }
        }


        #endregion

        /// <summary>
        /// Stops the keyboard hook and tmTg before the modal quantity dialog; neither is restarted
        /// in this method.
        /// </summary>
        public void ShowStornoMenge()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                var stornoMenge = new DboxStornoMengeH(_MKD);
                stornoMenge.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Opens the same dialog class as ShowStornoMenge, with an extra true argument.
        /// </summary>
        public void ShowAlter()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                var show = new DboxStornoMengeH(_MKD, true);
                show.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        /// <summary>
        /// Redraws the article buttons from KasseDaten.Daten2 with false as the second argument;
        /// failures are only logged.
        /// </summary>
        public void RefreshArButtons()
        {
            try
            {
                DisplayArtikelArButtons(_MKD.KasseDaten.Daten2, false);
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
            }
        }


        /// <summary>
        /// Opens the handheld or the standard discount dialog depending on isHandyModus. The
        /// finally block resets the input box even after an error.
        /// </summary>
        public void ShowDboxRabatt()
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    var showDboxRabatt = new Forms.frmShowDboxRabattH(_MKD);
                    showDboxRabatt.ShowDialog();
                }
                else
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    var showDboxRabatt = new Forms.frmShowDboxRabatt(_MKD);
                    showDboxRabatt.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxRabatt " + ex.Message);
            }
            finally
            {
                ResetMengenEingabe();
            }
        }

        /// <summary>
        /// Places pnMBDisp over the hidden article panel at the same location and size, then fills
        /// lstMBDisp from KasseList. Each entry is split by SplittStringData: field 1 with three
        /// decimals is the first column, field 2 the second, and fields 0 and 3 joined by "|" form
        /// the tag. The article panel is not made visible again here.
        /// </summary>
        public void ShowMbDisp()
        {
            try
            {
                pnArtikel.Visible = false;

                pnMBDisp.Visible = true;
                pnMBDisp.Location = pnArtikel.Location;
                pnMBDisp.Size = pnArtikel.Size;

                lstMBDisp.Items.Clear();
                foreach (string sStrings in _MKD.KasseDaten.KasseList)
                {
                    var sSplitt = clsHelpFunc.SplittStringData(sStrings);
                    var item = new ListViewItem(clsHelpFunc.GetFormatedDouble3(sSplitt[1]));
                    item.SubItems.Add(sSplitt[2].Trim());
                    item.Tag = sSplitt[0].Trim() + "|" + sSplitt[3].Trim();
                    lstMBDisp.Items.Add(item);
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowMBDisp " + ex.Message);
            }
        }

        /// <summary>
        /// Clears the click buffer and stops the reader named by the Chipleser code before the
        /// modal top-up dialog. Codes C, P, S and F stop their reader if it exists; B and unknown
        /// codes stop nothing. The reader is not restarted in this method.
        /// </summary>
        public void ShowDboxChipAufwerten()
        {
            try
            {
                _clickBuffer.Clear();
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "B":
                            break;
                    case "C":
                        if (clsVariablen.Ordercard != null)
                            clsVariablen.Ordercard.CloseReader();
                        break;
                    case "P":
                        if (clsVariablen.NfcReader != null)
                            clsVariablen.NfcReader.CloseReader();
                        break;
                    case "S":
                        if (clsVariablen.m_ChipSipass != null)
                            clsVariablen.m_ChipSipass.StopPolling();
                        break;
                    case "F":
                        if (clsVariablen.informACR89QOT != null)
                            clsVariablen.informACR89QOT.StoppReader();
                        break;
                }

                keyboardhook.Stop();
                tmTg.Enabled = false;
                var showDboxChipAufwerten = new frmDboxChipAufwerten(_MKD);
                showDboxChipAufwerten.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxChipAufwerten " + ex.Message);
            }
        }

        /// <summary>
        /// Stops the reader the same way as ShowDboxChipAufwerten, then opens the chip management
        /// dialog. Afterwards, unless the dialog set DoNotEnableCardReader, isChipAktiv is cleared
        /// for each of the five known codes. Code F also sets IsChipButtonBoniersystem; other codes
        /// leave both unchanged.
        /// </summary>
        public void ShowDboxChipVerwaltung()
        {
            try
            {
                _clickBuffer.Clear();
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "B":
                        break;
                    case "C":
                        if (clsVariablen.Ordercard != null)
                            clsVariablen.Ordercard.CloseReader();
                        break;
                    case "P":
                        if (clsVariablen.NfcReader != null)
                            clsVariablen.NfcReader.CloseReader();
                        break;
                    case "S":
                        if (clsVariablen.m_ChipSipass != null)
                            clsVariablen.m_ChipSipass.StopPolling();
                        break;
                    case "F":
                        if (clsVariablen.informACR89QOT != null)
                            clsVariablen.informACR89QOT.StoppReader();
                        break;
                }

                keyboardhook.Stop();
                tmTg.Enabled = false;
                var boxChipVerw = new frmShowDboxChipVerwaltung(_MKD);
                boxChipVerw.ShowDialog();

                if (boxChipVerw.DoNotEnableCardReader) return;

                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "P":
                        isChipAktiv = false;
                        break;
                    case "C":
                        isChipAktiv = false;
                        break;
                    case "B":
                        isChipAktiv = false;
                        break;
                    case "S":
                        isChipAktiv = false;
                        break;
                    case "F":
                        _MKD.KasseDaten.IsChipButtonBoniersystem = true;
                        isChipAktiv = false;
                        break;
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxChipVerwaltung " + ex.Message);
            }
        }

        /// <summary>
        /// Does something only in handheld mode, where the dialog is kept in showDboxPreisH; in any
        /// other mode the call does nothing.
        /// </summary>
        public void ShowPreis()
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    showDboxPreisH = new DboxPreisH(_MKD);
                    showDboxPreisH.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowPreis " + ex.Message);
            }
        }

        /// <summary>
        /// showDboxWaage still references the dialog after it closes, so ShowDboxWaageStatus can
        /// reach it later.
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
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowWaage " + ex.Message);
            }
        }

        /// <summary>
        /// Opens frmShowDboxZaehler with true, false; ShowDboxIstbestand opens the same form with
        /// false, true.
        /// </summary>
        public void ShowDboxZaehlerstand()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                var showDboxZaehler = new Forms.frmShowDboxZaehler(_MKD, true, false);
                showDboxZaehler.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxZaehler " + ex.Message);
            }
        }

        /// <summary>
        /// Handheld mode only; in other modes nothing happens.
        /// </summary>
        public void ShowStornoGrund()
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    var boxStornogrund = new DboxStornogrundH(_MKD);
                    boxStornogrund.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxStornoGrund " + ex.Message);
            }
        }

        public void ShowDboxIstbestand()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                var showDboxZaehler = new Forms.frmShowDboxZaehler(_MKD, false, true);
                showDboxZaehler.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxIstbestand " + ex.Message);
            }
        }

        /// <summary>
        /// Sets isFixeBeilagen before the dialog. Unlike the other openers here, it leaves the
        /// keyboard hook and tmTg running.
        /// </summary>
        public void ShowDboxBeilagen()
        {
            try
            {
                isFixeBeilagen = true;
                var dboxBeilagen = new DboxBeilagenH(_MKD);
                dboxBeilagen.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxBeilagen " + ex.Message);
            }
        }

        /// <summary>
        /// Handheld mode only: opens DboxBedienerTischUebergabeH with true as its second argument.
        /// </summary>
        public void ShowDboxAnzahlung()
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    keyboardhook.Stop();
                    tmTg.Enabled = false;
                    var showDboxUebergabe = new DboxBedienerTischUebergabeH(_MKD, true);
                    showDboxUebergabe.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxAnzahlung " + ex.Message);
            }
        }

        /// <summary>
        /// Stops hook and timer, then opens DboxZlDispH with true.
        /// </summary>
        public void ShowDboxZaDisp()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                var showDboxZlDisp = new DboxZlDispH(_MKD, true);
                showDboxZlDisp.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxZaDisp " + ex.Message);
            }
        }

        /// <summary>
        /// Card polling is off, and isProduktInfoAktiv is true, only while the modal dialog is
        /// open; polling is switched back on when the dialog closes.
        /// </summary>
        public void ShowDboxProduktInfo()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;

                DisablePollingModeChipLeser();
                isProduktInfoAktiv = true;
                frmProduktInfo dboxProduktInfo = new frmProduktInfo(_MKD);
                dboxProduktInfo.ShowDialog();
                isProduktInfoAktiv = false;
                SetPollingModeChipLeser();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxProduktInfo " + ex.Message);
            }
        }

        /// <summary>
        /// Follows the same sequence as ShowDboxProduktInfo, using frmLagerBestand.
        /// </summary>
        public void ShowDboxLagerBestand()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;

                DisablePollingModeChipLeser();
                isProduktInfoAktiv = true;
                frmLagerBestand dboxProduktInfo = new frmLagerBestand(_MKD);
                dboxProduktInfo.ShowDialog();
                isProduktInfoAktiv = false;
                SetPollingModeChipLeser();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxProduktInfo " + ex.Message);
            }
        }

        #region DBoxAenderung

        /// <summary>
        /// false hides the booking panels, edit button, total, OK label and input box and shows
        /// pnEdit; true reverses this.
        /// </summary>
        private void SetAenderungVisible(bool endis)
        {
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
        /// Lists the rows GetKaarBonsort returns for 9900 and 9999 as the article number minus
        /// 9900, "-" and the name, so arnr 9903 named "Suppe" gives "3-Suppe". The loop stops once
        /// BonsortierungBegrenzung rows are taken, but the first row is always added when there is
        /// one. A logged error gives null.
        /// </summary>
        private List<string> SelectTableBonsortierung()
        {
            List<string> value = null;
            try
            {
                value = new List<string>();
                DataTable data = clsVariablen.BtrvAccess.GetKaarBonsort(9900, 9999);

                int zaehler = 0;
                foreach (DataRow dr in data.Rows)
                {
                    zaehler++;
                    int arnr = int.Parse(dr["arnr"].ToString()) - 9900;
                    var txt = arnr + "-" + dr["arbez"].ToString();
                    value.Add(txt);
                    if (zaehler >= _MKD.KasseDaten.BonsortierungBegrenzung) break;
                }
                return value;
            }
            catch (Exception ex)
            {
                var logE = new clsLogException(ex, clsVariablen.Workstation);
                return null;
            }
        }

        /// <summary>
        /// Opens the line edit view. With the lock active, the lock timer stops and bNoPollingKey
        /// is set; RefreshBonierteArtikel clears it again outside edit mode. The list is refreshed
        /// in edit mode unless isEditSelected is set, in which case that flag is only reset. Errors
        /// are logged and shown in a message box.
        /// </summary>
        public void ShowDboxAenderung()
        {
            if (_MKD.KasseDaten.SchlossAktiviert)
            {
                _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                clsVariablen.bNoPollingKey = true;
            }

            try
            {
                keyboardhook.Stop();
                SetAenderungVisible(false);
                tmTg.Enabled = false;
                if (!isEditSelected)
                {
                    RefreshBonierteArtikel(true);
                }
                else isEditSelected = false;

                isAenderungWasAktiv = true;
                btnZoom.Visible = false;

                // Every edit control starts disabled, and the flags below enable them one by one.
                txtEditRetr.Enabled = false;
                txtEditMenge.Enabled = false;
                txtEditPreis.Enabled = false;
                txtEditBez.Enabled = false;
                cboEditPreis.Enabled = false;
                btnEditSplitten.Enabled = false;
                btnEditZimmer.Enabled = false;
                btnEditRetrLoeschen.Enabled = false;
                cboEditBonsort.Enabled = false;
                string typ;
                // Field 0 of Daten2 is a flag string. Characters 0 to 8 enable, in order, retr,
                // quantity, price, name, split, price list, room, retr delete and bonsort, so
                // "110000001" enables retr, quantity and bonsort. A string shorter than nine
                // characters raises into the catch.
                var splitted = _MKD.KasseDaten.Daten2.Split('|');
                char[] chAenderung = splitted[0].ToCharArray();

                if (chAenderung[0] == '1')
                {
                    txtEditRetr.Enabled = true;
                    // extBoxAend points at the retr box only when that field is editable.
                    extBoxAend = txtEditRetr;
                }
                if (chAenderung[1] == '1')
                {
                    txtEditMenge.Enabled = true;
                }
                if (chAenderung[2] == '1')
                {
                    txtEditPreis.Enabled = true;
                }
                if (chAenderung[3] == '1')
                {
                    txtEditBez.Enabled = true;
                }
                if (chAenderung[4] == '1')
                {
                    btnEditSplitten.Enabled = true;
                }
                if (chAenderung[5] == '1')
                {
                    cboEditPreis.Enabled = true;
                }
                if (chAenderung[6] == '1')
                {
                    btnEditZimmer.Enabled = true;
                }
                if (chAenderung[7] == '1')
                {
                    btnEditRetrLoeschen.Enabled = true;
                }
                // The combo is filled from SelectTableBonsortierung. An empty or failed list
                // leaves it disabled and blank.
                if (chAenderung[8] == '1')
                {
                    cboEditBonsort.Enabled = true;
                    cboEditBonsort.Items.Clear();
                    List<string> listeClb = SelectTableBonsortierung();
                    if (listeClb != null && listeClb.Count > 0)
                    {
                        if (listeClb != null)
                        {
                            foreach (string st in listeClb)
                            {
                                cboEditBonsort.Items.Add(st);
                            }
                        }
                        // Bonsortierung

                        try
                        {
                            // Field 9 is parsed to drop leading zeros, so "03" becomes "3" and
                            // selects an entry starting "3-" if there is one, otherwise plain "3"
                            // is shown. A non-numeric field 9 disables and clears the combo.
                            cboEditBonsort.Text = int.Parse(splitted[9].Trim()).ToString();
                            foreach (string st in listeClb)
                            {
                                if (st.StartsWith(int.Parse(splitted[9].Trim()).ToString() + "-"))
                                {
                                    cboEditBonsort.Text = st;
                                }
                            }
                        }
                        catch
                        {
                            cboEditBonsort.Enabled = false;
                            cboEditBonsort.Text = "";
                        }

                    }
                    else
                    {
                        cboEditBonsort.Enabled = false;
                        cboEditBonsort.Text = "";
                    }

                }
                else
                {
                    // When bonsort is not editable, the raw field 9 is kept in the combo's Tag.
                    cboEditBonsort.Text = "";
                    cboEditBonsort.Tag = splitted[9].Trim();
                }

                // The remaining Daten2 fields are: 1 price label, 2 price list text ("Preis" when
                // empty), 3 retr, 4 sign, 5 quantity, 6 price, 7 name, 8 rest.
                lblEditPreis.Text = splitted[1].Trim();
                if (string.IsNullOrEmpty(splitted[2].Trim()))
                {
                    cboEditPreis.Text = "Preis";
                }
                else
                {
                    cboEditPreis.ResetText();
                    cboEditPreis.Text = splitted[2].Trim();
                }

                txtEditRetr.Text = splitted[3].Trim();


                double realMenge;
                double menge;
                typ = splitted[4].Trim();
                menge = 0;
                realMenge = 0;
                // realMenge is the quantity: "2500" gives 2.500. It is negated for sign "-" and
                // is 0 when field 5 is not a number.
                if (double.TryParse(splitted[5].Trim(), out menge))
                {
                    realMenge = menge / 1000;
                }
                else realMenge = 0;
                if (typ == "-") realMenge *= -1;

                txtEditMenge.Text = clsHelpFunc.FormatDouble3(realMenge);

                txtEditPreis.Text = clsHelpFunc.GetFormatedDouble2(splitted[6]);

                txtEditBez.Text = splitted[7].Trim();
                int picl = 0;
                // The rest is shown as an integer ("007" gives "7") and left blank when it is not
                // numeric.
                if (int.TryParse(splitted[8].Trim(), out picl))
                {
                    lblEditRest.Text = int.Parse(splitted[8]).ToString();
                }
                else
                {
                    lblEditRest.Text = string.Empty;
                }

                txtEditRetr.Focus();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxAenderung " + ex.Message);
            }
        }
        #endregion

        #region Waage


        /// <summary>
        /// true passes the reading to the open scale dialog through WaageGelesen. false asks an
        /// existing scale dialog to show itself, or writes a "C" record when none has been created
        /// yet.
        /// </summary>
        public void ShowDboxWaageStatus(bool waagegelesen)
        {
            try
            {
                if (waagegelesen)
                {
                    showDboxWaage.WaageGelesen();
                }
                else
                {
                    if (showDboxWaage != null)
                    {
                        showDboxWaage.ShowDboxWaage();
                    }
                    else
                    {
                        KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
                    }
                }
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }

        #endregion

        /// <summary>
        /// Passes only KasseDaten to DBoxZwReH, not the whole _MKD.
        /// </summary>
        public void ShowDboxZwRe()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                var dboxZwRe = new DBoxZwReH(_MKD.KasseDaten);
                dboxZwRe.ShowDialog();
            }
            catch (Exception ex)
            {
                var log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }

        /// <summary>
        /// Opens DboxMengeSplittH in handheld mode, otherwise DboxMengeSplitt. On any error it
        /// writes a "C" record for clsVariablen.Workstation rather than _MKD.WS.
        /// </summary>
        public void BeilageMenge()
        {
            try
            {
                if (clsVariablen.isHandyModus)
                {
                    var dboxMenge = new DboxMengeSplittH(_MKD);
                    dboxMenge.ShowDialog();
                }
                else
                {
                    var dboxMenge = new DboxMengeSplitt(_MKD);
                    dboxMenge.ShowDialog();
                }
            }
            catch (Exception)
            {
                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation);
            }
        }
        #endregion
    }
}
