/*
 * Handles the clicks of the keypad, function, category and navigation buttons on the DboxBonieren
 * form, turning input in txtEingabe into requests written through
 * KassePelrivexFilePCOM.WriteKasseFile under keys such as "PBTXTNR" plus a button number,
 * "PREISE?", "PGUP", "PGDN" and "CHIPSTATUS". Most handlers return at once when CheckCodeMaskeFile
 * reports true or when one of the shared busy flags (isBonierungAktiv, isStornoAktiv, isUpDown,
 * isPreiseRefreshAktiv, isLoading, isChipPolling, isMBAktiv) is set. Several handlers set one of
 * these flags before writing; this file sets isBonierungAktiv, isStornoAktiv and isUpDown but
 * never clears them. Quantities travel as thousandths and prices as whole numbers, each
 * zero-padded to a fixed width. Every path that ends the session sets isClosingOK before calling
 * Close, and bsparte_Click also resets the FixeBeilagen quantity limit that btnAnzg_Click
 * enforces.
 */
using ExtendedTextBox;
using kalock;
using KassePelrivexBoniersystem.Buttons;
using KassePelrivexBoniersystem.Devices;
using KassePelrivexBoniersystem.Forms;
using KassePelrivexBoniersystem.Helper;
using Pelrivex;
using Pelrivex.PelrivexChipKasse;
using Pelrivex.PelrivexKasse;
using NFCReaderWriter;
using Ordercard;
using ReSize;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Sysbytes.Controls;
using static Pelrivex.PelrivexKasse.cls12MitNeuemVersand;


namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {

        /// <summary>
        /// Sends this button's text number, carrying the entry as a 16-digit amount in hundredths
        /// when the entry is numeric, and then always closes the form.
        /// </summary>
        private void btnTi_Click(object sender, EventArgs e)
        {
            // CheckCodeMaskeFile is the first check in each guarded handler; when it returns true,
            // the click is ignored with no feedback.
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            // The click passes only when none of the six busy flags is set and isMBAktiv is false
            // as well.
            if (!(!isBonierungAktiv && !isStornoAktiv && !isUpDown && !isPreiseRefreshAktiv && !isLoading && !isChipPolling) || isMBAktiv)
            {
                return;
            }


            if (txtEingabe.Text.Length > 0)
            {
                double dTest = 0;
                if (double.TryParse(txtEingabe.Text, out dTest))
                {
                    // The entry is read as a decimal and scaled to hundredths, so "12.5" gives
                    // 1250 and is sent as "0000000000001250". Math.Round on a double rounds
                    // midpoints to even.
                    long lin = (long)Math.Round(dTest * 100);
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), string.Format("{0:D16}", lin), _MKD.WS);
                }
                else
                {
                    // Entry text that isn't a number is dropped, and the request goes out with no
                    // value, the same as with an empty entry.
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), _MKD.WS);
                }
            }
            else
            {
                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), _MKD.WS);
            }

            // isClosingOK is set before each Close call in this file.
            isClosingOK = true;
            Close();
        }

        /// <summary>
        /// On-screen keypad: it types the pressed button's text into txtEingabe by focusing the box
        /// and sending the text as keystrokes with SendKeys. It refuses to act while Caps Lock is
        /// on, and it blocks a second decimal separator and a second "x".
        /// </summary>
        private void btn0_Click(object sender, EventArgs e)
        {
            try
            {
                if (clsHelpFunc.GetCapsLockStatus())
                {
                    MessageBox.Show("Bitte CAPSLOCK auf der Tastatur deaktivieren!");
                    return;
                }
                Button btn = (Button)sender;
                // isNullPressed records a pressed "0". btnAnzg_Click and btnPushButton_Click clear
                // it again.
                if (btn.Text == "0")
                    isNullPressed = true;

                // "C" only clears the entry. Both branches call ResetMengenEingabe, so
                // eingabeMenge does not change the result.
                if (btn.Text == "C")
                {
                    if (eingabeMenge)
                    {
                        ResetMengenEingabe();
                    }
                    else ResetMengenEingabe();
                    return;
                }
                // Separator rule: on an empty entry it is ignored. Without an "x", only one
                // separator is allowed in the whole entry. With an "x", a separator is ignored
                // when the part after the "x" is empty or already has one. So "2.5x3" may still
                // take a separator in the part after the "x".
                if (btn.Text == "." || btn.Text == ",")
                {
                    if (txtEingabe.Text.Trim() == string.Empty)
                    {
                        txtEingabe.Focus();
                        return;
                    }
                    if (txtEingabe.Text.Contains(".") || txtEingabe.Text.Contains(","))
                    {
                        if (txtEingabe.Text.Contains("x"))
                        {
                            // The entry contains an "x" here, so Split yields at least two parts
                            // and index 1 exists.
                            string[] eingabeArrWert = txtEingabe.Text.Split('x');
                            if (eingabeArrWert[1].Trim() == string.Empty)
                            {
                                txtEingabe.Focus();
                                return;
                            }
                            if (eingabeArrWert[1].Contains(".") || eingabeArrWert[1].Contains(","))
                            {
                                txtEingabe.Focus();
                                return;
                            }
                        }
                        else
                        {
                            if (txtEingabe.Text.Contains(".") || txtEingabe.Text.Contains(","))
                            {
                                txtEingabe.Focus();
                                return;
                            }
                        }
                    }
                }

                // "X" starts the part after the quantity. An empty entry or "0" is first set to
                // "1", and the lowercase "x" is sent because the booking code splits on 'x'. A
                // second "x" is never added.
                if (btn.Text == "X")
                {
                    if (txtEingabe.Text.Trim() == string.Empty || txtEingabe.Text.Trim() == "0")
                    {
                        txtEingabe.Text = "1";
                        txtEingabe.SelectionLength = txtEingabe.Text.Length;
                    }
                    txtEingabe.Focus();
                    if (!txtEingabe.Text.Contains("x")) SendKeys.Send(btn.Text.ToLower());
                }
                else
                {
                    txtEingabe.Focus();
                    SendKeys.Send(btn.Text);
                }
            }
            catch (Exception ex)
            {
                // The exception is logged with the workstation name and shown in a message box.
                // The entry text stays as it was.
                var clsex = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("btnAnzg_Click " + ex.Message);
            }

        }

        /// <summary>
        /// Books the entry as an item with its price typed in, in one of two forms. "quantity x
        /// price" (or "*") books the quantity in thousandths with its sign. A plain whole number
        /// books quantity 1 at that price. For example, "2x350" passes sign "+", quantity 2000 and
        /// price "0000000000350" to WriteBonierungToCode. Any malformed entry simply clears the
        /// input.
        /// </summary>
        private void btnAnzg_Click(object sender, EventArgs e)
        {
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            // Unlike btnTi_Click and btnPushButton_Click, isMBAktiv does not block this handler.
            if (!(!isBonierungAktiv
                && !isStornoAktiv
                && !isUpDown
                && !isPreiseRefreshAktiv
                && !isLoading)
                || isChipPolling)
            {
                return;
            }
            decimal i;
            isNullPressed = false;
            // An empty entry only resets the input; nothing is booked.
            if (string.IsNullOrEmpty(txtEingabe.Text))
            {
                ResetMengenEingabe();
            }
            else
            {
                try
                {
                    // Both separators are split at once. Only parts 0 and 1 are used, so in
                    // "2x3x4" the trailing "4" is ignored.
                    if (txtEingabe.Text.Contains("x") || txtEingabe.Text.Contains("*"))
                    {
                        char[] testd = { 'x', '*' };
                        string[] sTest = txtEingabe.Text.Split(testd);
                        // The quantity part must parse as a decimal and eingabeMenge must be true.
                        // Otherwise, or when the quantity exceeds 999, the input is reset without
                        // booking.
                        if (decimal.TryParse(sTest[0], out i) && eingabeMenge)
                        {
                            if (i > 999)
                            {
                                ResetMengenEingabe();
                                return;
                            }
                        }
                        else
                        {
                            ResetMengenEingabe();
                            return;
                        }
                        // eingabeMenge is already known to be true here from the check above, so a
                        // price part that is not a whole number, such as "3.50", always resets the
                        // input.
                        if (!long.TryParse(sTest[1], out _))
                        {
                            if (eingabeMenge)
                            {
                                ResetMengenEingabe();
                                return;
                            }
                        }
                        double dMenge = 0;
                        string sBereich = "+";


                    // A quantity of zero is booked as one, so "0x350" books a quantity of 1000
                    // thousandths.
                    if (double.Parse(sTest[0]) != 0)
                    {
                        dMenge = double.Parse(sTest[0]);
                    }
                    else
                        dMenge = 1;

                    // The sign goes separately and the quantity goes as a magnitude in
                    // thousandths. For example, "-1.5x200" gives sBereich "-" and iMenge 1500.
                    if (dMenge < 0) sBereich = "-";
                    int iMenge = Math.Abs((int)Math.Round(dMenge * 1000));
                    // While FixeBeilagenAktiv is set, each booked quantity adds to
                    // vglMengeFixeBeilagen. When a booking would push the total past
                    // GrenzMengeFixeBeilagen, nothing is booked. Instead, the category button is
                    // clicked again, and bsparte_Click resets the three limit fields itself. For
                    // example, with a limit of 2000 and 1000 already counted, "2x100" reaches 3000
                    // and is refused.
                    if (FixeBeilagenAktiv)
                    {
                        vglMengeFixeBeilagen += Convert.ToInt32(iMenge);
                        if (vglMengeFixeBeilagen > GrenzMengeFixeBeilagen)
                        {
                            if (FixeBeilagenSpartenButton != null)
                                bsparte_Click(FixeBeilagenSpartenButton, new EventArgs());
                            else
                                bsparte_Click(letzterSpartenButton, new EventArgs());
                            ResetMengenEingabe();
                            FixeBeilagenAktiv = false;
                            GrenzMengeFixeBeilagen = 0;
                            vglMengeFixeBeilagen = 0;
                            return;
                        }
                    }
                    // This is set before the write, so the guards here reject further clicks while
                    // it stays set.
                    isBonierungAktiv = true;
                    // The price part must be a whole number; a part like "3.50" was discarded
                    // above. D13 pads to 13 digits, so "350" becomes "0000000000350".
                    string sTmpEinz = string.Format("{0:D13}", long.Parse((sTest[1])));
                        WriteBonierungToCode(sBereich, iMenge, sTmpEinz, string.Empty, 0);
                        ResetMengenEingabe();
                        return;
                    }
                    else
                    {
                        // The second form of entry: the whole entry must be a whole-number price,
                        // and anything else resets the input.
                        long lEinzelpreis = 0;
                        if (!long.TryParse(txtEingabe.Text, out lEinzelpreis))
                        {
                            ResetMengenEingabe();
                            return;
                        }
                        string sEinzelpreis = string.Format("{0:D13}", long.Parse(txtEingabe.Text));
                        double dAnzg = 1;
                        string sAnzgBere = "+";



                    // dAnzg is fixed at 1 here, so every plain-price booking has quantity 1000 and
                    // sign "+".
                    int iAnzg = Math.Abs((int)(dAnzg * 1000));
                    // This is the same FixeBeilagen limit check as in the quantity branch,
                    // counting 1000 per booking.
                    if (FixeBeilagenAktiv)
                    {
                        vglMengeFixeBeilagen += Convert.ToInt32(iAnzg);
                        if (vglMengeFixeBeilagen > GrenzMengeFixeBeilagen)
                        {
                            if (FixeBeilagenSpartenButton != null)
                                bsparte_Click(FixeBeilagenSpartenButton, new EventArgs());
                            else
                                bsparte_Click(letzterSpartenButton, new EventArgs());
                            ResetMengenEingabe();
                            FixeBeilagenAktiv = false;
                            GrenzMengeFixeBeilagen = 0;
                            vglMengeFixeBeilagen = 0;
                            return;
                        }
                    }
                    WriteBonierungToCode(sAnzgBere, iAnzg, sEinzelpreis, string.Empty, 0);
                        ResetMengenEingabe();
                    }
                }
                catch (Exception ex)
                {
                    // Parse failures not caught above end up here. They are logged, the message is
                    // shown, and the entry is left as it was.
                    var clsex = new clsLogException(ex, clsVariablen.Workstation);
                    MessageBox.Show("btnAnzg_Click " + ex.Message);
                }
            }
        }
        /// <summary>
        /// Leaves the mode entered with key "24" in btnPushButton_Click. It shows the panels and
        /// position list again, hides the article buttons, and restores the btnSammeln text and tag
        /// saved when that mode started. It then writes "PBTXTNR24". clsVariablen.IsPgmModus is not
        /// changed here.
        /// </summary>
        private void btnPGMBack_Click(object sender, EventArgs e)
        {
            pnAnzeige.Visible = true;
            pnInfo.Visible = true;
            pnFunktionen.Visible = true;
            lstPositionen.Visible = true;
            btnKarte.Visible = true;
            btnPGMBack.Visible = false;
            btnArtikelstamm.Visible = false;
            btnAddArtikel.Visible = false;
            btnDelArtikel.Visible = false;
            btnDelArtikel.BackColor = Color.LightGreen;
            bPgm = false;
            btnPGM.BackColor = Color.BlanchedAlmond;
            isAddArtikelAktiv = false;
            _delArtikel = false;
            btnSammeln.Text = btnText;
            btnSammeln.Tag = btnTag;
            KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + "24", _MKD.WS);
            // && binds tighter than ||, so the timer starts whenever Tischnachxminutenverlassen is
            // above 0. With only Manuellanmeldennachxminutenverlassen above 0, it starts only when
            // the lock is off or clsVariablen.SchlossDeactivated is set.
            if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 || _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0 && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated))
            {
                tmTg.Enabled = true;
                // vglDateTime is stamped at the moment tmTg is enabled again.
                vglDateTime = DateTime.Now;
            }
        }

        /// <summary>
        /// Handles the function keys, branching on the number that GetOnlyNrButton reads from the
        /// sender. bClosing starts true; keys that keep the form open set it false. Most keys end
        /// in the shared tail at the bottom, which closes the form if bClosing is still true and
        /// writes "PBTXTNR" plus GetTextNrButton(sender). Keys 10, 11 and 14 leave through their
        /// own branches instead.
        /// </summary>
        private void btnPushButton_Click(object sender, EventArgs e)
        {
            bool bClosing = true;
            bool bChipZw = false;
            string sTaste = GetOnlyNrButton(sender);
            var eButton = (Button)sender;
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            if (!(!isBonierungAktiv
            && !isStornoAktiv
            && !isUpDown
            && !isPreiseRefreshAktiv
            && !isLoading
            && !lockReadChip
            && !isChipPolling)
            || isMBAktiv)
            {
                return;
            }

            // clsVariablen.isButtonAktiv is set just before the tail closes the form, and this
            // file never clears it. After that, every key here is ignored.
            if (clsVariablen.isButtonAktiv)
                return;
            if (string.IsNullOrEmpty(sTaste)) return;
            vglDateTimeFlags = DateTime.Now;
            isNullPressed = false;
            // Chip-reader polling is turned off for every accepted key. In this file, only
            // cancelling the key "29" dialog turns it back on.
            DisablePollingModeChipLeser();
            if (sTaste == "22")
            {
                if (isBonierungAktiv)
                {
                    return;
                }
                isBonierungAktiv = true;
                isSammelnAktiv = true;
                bClosing = false;
            }
            if (sTaste == "19")
            {
                if (isBonierungAktiv) return;
                bClosing = false;
                isBonierungAktiv = true;
            }
            if (sTaste == "12")
            {
                isBonierungAktiv = true;
            }
            // Key "10" sends the entry as a signed count of thousandths, written as sign, "|" and
            // 8 digits. "12" becomes "+|00012000" and "-3.5" becomes "-|00003500". The cast
            // truncates instead of rounding. An entry that is zero or not a number sends
            // "+|00000000". The form stays open.
            if (sTaste == "10")
            {
                double t = 0;
                double.TryParse(txtEingabe.Text, out t);
                if (t != 0)
                {
                    double dTinr = 0;
                    string sTiBere = "+";
                    dTinr = t;
                    if (dTinr < 0) sTiBere = "-";
                    int iPersonal = Math.Abs((int)(dTinr * 1000));
                    string sTmpPers = sTiBere + "|" + string.Format("{0:D8}", iPersonal);
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, sTmpPers, _MKD.WS);
                }
                else
                {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, "+|00000000", _MKD.WS);
                }
                bClosing = false;
            }
            else if (sTaste == "11")
            {
                if (lstPositionen.SelectedItems.Count > 0)
                {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), GetZeilenummer(), _MKD.WS);
                }
                else
                {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), "01", _MKD.WS);
                }
            }
            else if (sTaste == "14")
            {
                bClosing = true;
                double dTmp = 0;
                double.TryParse(txtEingabe.Text, out dTmp);
                if (dTmp > 0)
                {
                    isBonierungAktiv = true;
                    double dTi2 = 0;
                    dTi2 = double.Parse(txtEingabe.Text);
                    int iPersonal = (int)(dTi2 * 1000);
                    string sTmpPers2 = string.Format("{0:D8}", iPersonal);
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, sTmpPers2, _MKD.WS);
                }
                else
                {
                    double dTinrOK = 0;
                    if (double.TryParse(lblEingabeOK.Text, out dTinrOK))
                    {
                        if (dTinrOK > 0)
                        {
                            isBonierungAktiv = true;
                            double dTi2 = 0;
                            dTi2 = dTinrOK;
                            int iPersonal = (int)(dTi2 * 1000);
                            string sTmpPers2 = string.Format("{0:D8}", iPersonal);
                            KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, sTmpPers2, _MKD.WS);
                        }
                        else
                        {
                            KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, "00000000", _MKD.WS);
                        }
                    }
                    else
                    {
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, "00000000", _MKD.WS);
                    }
                }
                if (bClosing == true)
                {
                    isClosingOK = true;
                    Close();
                }
            }
            else
            {
                // Every key other than "10", "11" and "14" passes through this chain of checks and
                // then reaches the key "29" dialog or the key "20"/"30"/"35" section and shared
                // tail.
                if (sTaste == "13")
                {
                    bClosing = true;
                }
                // With a positive entry, key "15" sends it rounded to thousandths, for example
                // "1.25" as "00001250", and then closes the form. Otherwise it continues to the
                // shared tail, which closes the form after writing. Either way, isBonierungAktiv
                // stays set.
                if (sTaste == "15")
                {
                    isBonierungAktiv = true;

                    double dTmp = 0;
                    double.TryParse(txtEingabe.Text, out dTmp);
                    if (dTmp > 0)
                    {
                        double dTi2 = 0;
                        dTi2 = double.Parse(txtEingabe.Text);
                        int iPersonal = Math.Abs((int)Math.Round(dTi2 * 1000, 3));
                        string sTmpPers2 = string.Format("{0:D8}", iPersonal);
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, sTmpPers2, _MKD.WS);
                        ResetMengenEingabe();
                        isClosingOK = true;
                        Close();
                        return;
                    }
                }
                // Key "36" follows the same rules as key "15" under its own number.
                if (sTaste == "36")
                {
                    isBonierungAktiv = true;

                    double dTmp = 0;
                    double.TryParse(txtEingabe.Text, out dTmp);
                    if (dTmp > 0)
                    {
                        double dTi2 = 0;
                        dTi2 = double.Parse(txtEingabe.Text);
                        int iPersonal = Math.Abs((int)Math.Round(dTi2 * 1000, 3));
                        string sTmpPers2 = string.Format("{0:D8}", iPersonal);
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, sTmpPers2, _MKD.WS);
                        ResetMengenEingabe();
                        isClosingOK = true;
                        Close();
                        return;
                    }
                }
                if (sTaste == "18")
                {
                    if (isBonierungAktiv) return;
                    isBonierungAktiv = true;
                    bClosing = false;
                }

                // Key "24" opens the mode that btnPGMBack_Click closes. On the first press, it
                // saves the btnSammeln text and tag, hides the booking panels, shows the article
                // buttons and stops tmTg. If clsVariablen.IsPgmModus is already set, it only
                // clears bPgm and restores btnSammeln. The form stays open and the generic request
                // is still written.
                if (sTaste == "24")
                {
                    bClosing = false;
                    isBonierungAktiv = true;
                    bPgm = true;
                    if (!clsVariablen.IsPgmModus)
                    {
                        bPgmSparteClick = true;
                        clsVariablen.IsPgmModus = true;
                        var eTmp = (Button)sender;
                        eTmp.BackColor = Color.Red;
                        btnText = btnSammeln.Text;
                        // btnSammeln.Tag must be non-null, because this method has no try block to
                        // catch the exception ToString would throw.
                        btnTag = btnSammeln.Tag.ToString();
                        btnArtikelstamm.Visible = isArtikelStammEnabled;
                        btnArtikelstamm.Tag = "31";
                        tmTg.Enabled = false;
                        btnAddArtikel.Visible = true;
                        btnDelArtikel.Visible = true;
                        pnAnzeige.Visible = false;
                        pnInfo.Visible = false;
                        pnFunktionen.Visible = false;
                        lstPositionen.Visible = false;
                        btnKarte.Visible = false;
                        btnPGMBack.Visible = true;
                    }
                    else
                    {
                        bPgm = false;
                        var eTmp = (Button)sender;
                        eTmp.BackColor = Color.BlanchedAlmond;
                        btnSammeln.Text = btnText;
                        btnSammeln.Tag = btnTag;
                    }
                }


                // Key "31" keeps the form open, while keys "32" and "34" close it through the
                // shared tail.
                if (sTaste == "31")
                {
                    bClosing = false;
                }
                if (sTaste == "32")
                {
                    bClosing = true;
                }
                if (sTaste == "34")
                {
                    bClosing = true;
                }
                // Key "27" toggles between "Mwst: 1" and "Mwst: 2". The button's colour is kept in
                // vglButtonColor while it shows red, and restored when it switches back.
                if (sTaste == "27")
                {

                    bClosing = false;
                    if (btnMwst.BackColor == Color.Red)
                    {
                        btnMwst.BackColor = vglButtonColor;
                        btnMwst.Text = "Mwst: 1";
                    }
                    else
                    {
                        Button eTmp = (Button)sender;
                        eTmp.Text = "Mwst: 2";
                        vglButtonColor = eTmp.BackColor;
                        eTmp.BackColor = Color.Red;
                    }
                }
                if (sTaste == "28")
                {
                    if (isBonierungAktiv) return;
                    isBonierungAktiv = true;
                    bClosing = false;
                }
                // Key "29" opens the manual chip dialog. On OK, isChipPolling is set and the
                // dialog's Uebergabe is written as "CHIPSTATUS". While isChipPolling is true, the
                // guards here ignore btnTi_Click, btnAnzg_Click and this handler. On cancel,
                // polling is turned back on. No "PBTXTNR" request is written for this key.
                if (sTaste == "29")
                {
                    KassePelrivexBoniersystem.Forms.frmShowDboxChipManuell frmTmp = new Forms.frmShowDboxChipManuell(_MKD);
                    if (frmTmp.ShowDialog() == DialogResult.OK)
                    {
                        isChipPolling = true;
                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", frmTmp.Uebergabe, _MKD.WS);
                    }
                    else
                    {
                        isChipPolling = false;
                        SetPollingModeChipLeser();
                    }
                    txtEingabe.Focus();
                    bClosing = false;
                }
                else
                {
                    // Key "20" depends on the reader type. For "G" or "A" it closes the form and
                    // re-enables btnZwBon. For any other type it keeps the form open, disables the
                    // chip timer and btnZwBon, and marks the chip button as pressed. bChipZw makes
                    // the tail send the plain key number instead of GetTextNrButton.
                    if (sTaste == "20")
                    {
                        if (_MKD.KasseDaten.Chipleser == "G" || _MKD.KasseDaten.Chipleser == "A")
                        {
                            bClosing = true;
                            btnZwBon.Enabled = true;
                        }
                        else
                        {
                            bClosing = false;
                            _MKD.KasseDaten.IsChipButtonBoniersystem = true;
                            tgChipleser.Enabled = false;
                            btnZwBon.Enabled = false;
                            
                            if (_MKD.KasseDaten.ChipPolling)
                            {
                                isChipButtonPressed = true;
                                lblChip.Text = "CHIP wird abgebucht";
                            }
                            isBonierungAktiv = true;
                        }
                        bChipZw = true;
                    }
                    if (sTaste == "30")
                    {
                        if (isBonierungAktiv) return;
                        isBonierungAktiv = true;
                        isMBAktiv = true;
                        bClosing = false;
                    }

                    // Key "35" toggles btnZoom between red and BlanchedAlmond, then writes its own
                    // request. It skips the shared tail, so it never closes the form.
                    if (sTaste == "35")
                    {
                        if (isBonierungAktiv) return;
                        isBonierungAktiv = true;
                        if (btnZoom.BackColor == Color.BlanchedAlmond)
                        {
                            btnZoom.BackColor = Color.Red;
                        }
                        else
                        {
                            btnZoom.BackColor = Color.BlanchedAlmond;
                        }
                        bClosing = false;
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, _MKD.WS);
                        txtEingabe.Focus();

                    }

                    else
                    {
                        txtEingabe.Focus();
                        // Close does not end this method, so the request further down is still
                        // written after the close has been requested.
                        if (bClosing)
                        {
                            clsVariablen.isButtonAktiv = true;
                            tmTg.Enabled = false;
                            isClosingOK = true;
                            Close();

                        }
                        // With reader "Z" and ChipNurUidlesen set, key "20" reads the chip
                        // directly and writes "CHIPSTATUS2" instead of a "PBTXTNR" request. If the
                        // reader is null or Poll fails, nothing is written and no message appears.
                        // The 100 ms sleep blocks the UI thread.
                        if (_MKD.KasseDaten.Chipleser == "Z" && clsVariablen.ChipNurUidlesen && sTaste == "20")
                        {
                            if (clsVariablen.m_ChipKaufmann != null)
                            {
                                if (clsVariablen.m_ChipKaufmann.Poll() == IKaufmannActiveXLeser.Mr1ErrorResults.MrxRes_Ok)
                                {
                                    if (clsVariablen.m_ChipKaufmann.ReadChipInfo() == IKaufmannActiveXLeser.Mr1ErrorResults.MrxRes_Ok)
                                    {
                                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS2", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);
                                        Thread.Sleep(100);
                                    }
                                    else
                                    {
                                        MessageBox.Show("Fehler beim Lesen der Chipdaten, bitte nochmals probieren!");
                                    }
                                }
                            }
                        }
                        else
                        {

                            if (bChipZw)
                            {
                                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + sTaste, _MKD.WS);
                                bChipZw = false;
                            }
                            else
                            {
                                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), _MKD.WS);
                            }
                        }
                    }
                }
            }
        }

       
        /// <summary>
        /// Closes the form from outside the button handlers, stopping tmTg before setting
        /// isClosingOK and closing.
        /// </summary>
        public void CloseBonierfenster()
        {
            tmTg.Enabled = false;
            isClosingOK = true;
            Close();
            
        }


        /// <summary>
        /// Requests cancellation of the selected position, sending its row number from
        /// GetZeilenummer. It runs only when no cancellation is already pending and a row is
        /// selected. The input is reset in both of those cases, and the entry box gets focus again
        /// in every case.
        /// </summary>
        private void btnSto_Click(object sender, EventArgs e)
        {
            try
            {
                if (!isStornoAktiv)
                {
                    if (lstPositionen.SelectedItems.Count > 0)
                    {
                        isStornoAktiv = true;
                        if (lstPositionen.Items.Count == 1)
                        {
                            // With only one position in the list, iPosIndex is set to -1.
                            iPosIndex = -1;
                        }
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), GetZeilenummer(), _MKD.WS);
                    }
                    ResetMengenEingabe();
                }
            }
            catch (Exception ex)
            {
                var clsex = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("btnSto_Click " + ex.Message);
            }
            finally
            {
                txtEingabe.Focus();
            }
        }

        /// <summary>
        /// Sends one page-up request. isUpDown stays set, and while it is set, further page
        /// requests and the guarded handlers are ignored.
        /// </summary>
        private void btnAuf_Click(object sender, EventArgs e)
        {
            if (!isUpDown)
            {
                isUpDown = true;
                KassePelrivexFilePCOM.WriteKasseFile("PGUP",_MKD.WS);
            }
        }

        private void btnDown_Click(object sender, EventArgs e)
        {
            if (!isUpDown)
            {
                isUpDown = true;
                KassePelrivexFilePCOM.WriteKasseFile("PGDN", _MKD.WS);
            }
        }

        /// <summary>
        /// Toggles a leading minus on the entry: "12" becomes "-12" and "-12" becomes "12". Removal
        /// takes out the first "-" wherever it stands. An entry containing "x" is not changed; only
        /// the caret moves to the end. An empty entry gets a typed "-".
        /// </summary>
        private void btnPlusMinus_Click(object sender, EventArgs e)
        {
            if (txtEingabe.Text.Contains("x"))
            {
                txtEingabe.SelectionStart = txtEingabe.Text.Length;
                txtEingabe.Focus();
            }
            else if (txtEingabe.Text.Contains("-"))
            {
                txtEingabe.Text = txtEingabe.Text.Remove(txtEingabe.Text.IndexOf("-"), 1);
                txtEingabe.SelectionStart = txtEingabe.Text.Length;
                txtEingabe.Focus();
            }
            else
            {
                if (txtEingabe.Text.Trim() != string.Empty)
                {
                    txtEingabe.Text = txtEingabe.Text.Insert(0, "-");
                    txtEingabe.SelectionStart = txtEingabe.Text.Length;
                    txtEingabe.Focus();
                }
                else
                {
                    txtEingabe.Focus();
                    SendKeys.Send("-");
                }
            }
        }


        /// <summary>
        /// Handles a category button whose Tag holds the category code. It either redisplays the
        /// top level ("PREVIOUS"), shows subcategories, or sends a "PREISE?" request for the
        /// category. It also tracks the category last clicked and the value beilproSparte for Tag
        /// "6". The variable i records how far the method got, so that the error message can report
        /// it.
        /// </summary>
        private void bsparte_Click(object sender, EventArgs e)
        {
            // The FixeBeilagen limit is cleared before the guard, so it is cleared even on a click
            // that is ignored. btnAnzg_Click relies on this when it clicks a category button to
            // end the limit.
            GrenzMengeFixeBeilagen = 0;
            FixeBeilagenAktiv = false;
            vglMengeFixeBeilagen = 0;
            int i = 0;
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            if (isBonierungAktiv || isPreiseRefreshAktiv || isLoading)
            {
                string sTmp = string.Empty;
                if (isBonierungAktiv) sTmp = "isBonierungAktiv";
                if (isPreiseRefreshAktiv) sTmp += " isPreisRefreshaktiv";
                if (isLoading) sTmp += " isLoading";
                // A click is ignored while any of the three flags is set, and the flags involved
                // are logged.
                WriteLog.WriteLogFileOM("Variablen aktiv " + sTmp);
                return;
            }
            Button eButton = (Button)sender;
            // Every accepted click becomes the button that btnAnzg_Click clicks again when the
            // FixeBeilagen limit is exceeded.
            FixeBeilagenSpartenButton = eButton;
            i = 1;
            // A null Tag would throw here, outside the try block.
            string sSparte = eButton.Tag.ToString();
            i = 2;
            if (bPgm) bPgmSparteClick = true;
            else bPgmSparteClick = false;
            isFixeBeilagen = false;
            // SpartenButtonBeilagePressed survives only a second consecutive click on Tag "6". For
            // example, clicking "3", then "6", then "6" loads beilproSparte on the first "6" and
            // clicks the "3" button again on the second.
            if (!SpartenButtonBeilagePressed || sSparte != "6")
            {
                SpartenButtonBeilagePressed = false;
            }
            try
            {
                if (sSparte == "6")
                {
                    // Tag "6" is sent as beilproSparte, or as "BEIL" when that is empty.
                    if (string.IsNullOrEmpty(beilproSparte))
                    {
                        sSparte = "BEIL";
                    }
                    else
                    {
                        sSparte = beilproSparte;
                    }
                    if (SpartenButtonBeilagePressed)
                    {
                        if (letzterSpartenButtonBeil != null)
                        {
                            // This re-click goes through the same guard, so while
                            // isPreiseRefreshAktiv is still set from the previous request, it
                            // returns without doing anything.
                            bsparte_Click(letzterSpartenButtonBeil, new EventArgs());
                            SpartenButtonBeilagePressed = false;
                            return;
                        }
                    }
                    else
                        SpartenButtonBeilagePressed = true;
                }
                else
                {
                    // hashproUSp takes precedence over hashproSp when a code appears in both.
                    // Codes in neither map fall back to beilSubSparte, or to empty.
                    if (hashproSp.ContainsKey(sSparte) || hashproUSp.ContainsKey(sSparte))
                    {
                        if (hashproUSp.ContainsKey(sSparte))
                        {
                            beilproSparte = hashproUSp[sSparte].ToString();
                        }
                        else
                        {
                            beilproSparte = hashproSp[sSparte].ToString();
                            i = 9;
                        }
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(beilSubSparte))
                            beilproSparte = beilSubSparte;
                        else
                            beilproSparte = string.Empty;
                        i = 10;
                    }
                }
                if (letzterSpartenButton != null)
                {
                    // The previously highlighted button gets the card colours back before the new
                    // one turns red.
                    letzterSpartenButton.BackColor = KartenBackColor;
                    letzterSpartenButton.ForeColor = KartenForeColor;
                    i = 13;
                }
                eButton.BackColor = Color.Red;
                i = 14;
                letzterSpartenButton = eButton;
                // The Tag "6" button itself never becomes letzterSpartenButtonBeil, so the second
                // "6" click returns to the category clicked before it.
                if (!SpartenButtonBeilagePressed) letzterSpartenButtonBeil = eButton;
                i = 15;
                if (sSparte == "PREVIOUS")
                {
                    DisplaySparten(aktKarte, true);
                    beilSubSparte = string.Empty;
                    i = 16;
                }
                else
                {
                    // When the category has subcategories, they are shown and remembered.
                    // Otherwise the prices are requested and isPreiseRefreshAktiv blocks further
                    // category clicks and guarded keys.
                    if (CheckSubSparten(aktKarte, sSparte))
                    {
                        letzterUntergruppenButton = eButton;
                        DisplaySubSparten(aktKarte, sSparte);
                        beilSubSparte = beilproSparte;
                        i = 17;
                    }
                    else
                    {
                        arSparteDisp = sSparte;
                        arNextSite = false;
                        isPreiseRefreshAktiv = true;
                        i = 18;
                        KassePelrivexFilePCOM.WriteKasseFile("PREISE?", sSparte, _MKD.WS);
                        i = 19;
                    }
                }
            }
            catch (Exception ex)
            {
                var clsex = new clsLogException(ex, clsVariablen.Workstation);
                // The message reports the position marker i and the mapped category code.
                MessageBox.Show(ex.Message + " Position: " + i.ToString() + "Sparte: " + sSparte);
            }
            finally
            {
                // This runs after every path through the try block, including the early return
                // after the re-click. Clicks ignored by the guard never reach it.
                if (letzterSpartenButton != null)
                {
                    clsVariablen.BonierSparteButton = letzterSpartenButton;
                    i = 17;
                }
                txtEingabe.Focus();
            }
        }



        /// <summary>
        /// Fills the table labels from ListeBonierteArtikel, whose entries are '|'-separated. An
        /// entry whose first field contains "TINR" sets lblTischnummer from field 1 in hundredths,
        /// so "1250" shows 12.5 with two decimals. The first other entry sets lblSuTisch from sign
        /// field 11 and amount field 12 in hundredths, red if negative and green otherwise, and
        /// then stops the loop. "-" with "1999" shows -19.99 in red. Any parse or index error sets
        /// lblSuTisch to clsVariablen.SetToNull2NachKomma.
        /// </summary>
        private void RefreshSuTisch_Explicit()
        {
            try
            {
                foreach (string s in _MKD.KasseDaten.ListeBonierteArtikel)
                {
                    string[] sAr = s.Split('|');
                    if (sAr[0].Contains("TINR"))
                    {
                        decimal dTmp = Math.Round((decimal.Parse(sAr[1]) / 100), 2);
                        lblTischnummer.Text = string.Format("{0:F2}", dTmp);
                    }
                    else
                    {
                        string sVorzSuTi = sAr[11];
                        double dbetrag = (double.Parse(sAr[12]) / 100.00);
                        if (sVorzSuTi == "-")
                        {
                            dbetrag = dbetrag * (-1);
                            lblSuTisch.ForeColor = Color.Red;
                        }
                        else
                        {
                            lblSuTisch.ForeColor = Color.Green;
                        }
                        lblSuTisch.Text = clsHelpFunc.FormatDouble2(dbetrag);
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                var clsex = new clsLogException(ex, clsVariablen.Workstation);
                lblSuTisch.Text = clsVariablen.SetToNull2NachKomma;
            }
        }
    }
}
