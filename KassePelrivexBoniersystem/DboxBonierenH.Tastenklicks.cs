/*
 * Handles the keypad, function-key and category buttons of the main booking window and turns each
 * click into a request written through KassePelrivexFilePCOM.WriteKasseFile, most often keyed
 * "PBTXTNR" plus the button's number. Each handler first checks shared busy flags
 * (isBonierungAktiv, isStornoAktiv, isUpDown, isPreiseRefreshAktiv, isLoading, isChipPolling,
 * isMBAktiv) and drops the click while any relevant one is set. The digit keys build the entry in
 * txtEingabe by focusing it and sending keystrokes. The enter handler then reads that entry as
 * "quantity x article" or as a bare article number. No handler here clears isBonierungAktiv,
 * isStornoAktiv, isUpDown or isPreiseRefreshAktiv, so once set they block later clicks until
 * reset. Many paths end by setting isClosingOK and closing the form.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using KleinKasseDb;
using KassePelrivexBoniersystem;
using KassePelrivexBoniersystem.Forms;

using WpfKb.Types;
using WpfKb.Controls;
using RM_Mrt;

namespace KassePelrivexBoniersystem {
    /// <summary>
    /// Klasse: DboxBonierenH
    /// 
    /// Hauptbonierfenster der Dbox
    /// </summary>
    public partial class DboxBonierenH : Form {
        #region ClassProperties
        /// <summary>
        /// Sends the pressed text key together with the current entry, then closes the window. The
        /// entry is parsed with the current culture's number format and sent in hundredths as 16
        /// digits with leading zeros. For example, 12.5 becomes 1250 and is written as
        /// "0000000000001250". An empty or unparseable entry sends only the key code.
        /// </summary>
        private void btnTi_Click(object sender, EventArgs e) {
            // When CheckCodeMaskeFile returns true, the click is ignored before any flag or file
            // is touched.
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            // Unlike btnAnzg_Click, this guard also checks isMBAktiv, so text keys are blocked
            // while a multiple receipt is running.
            if (isBonierungAktiv || isStornoAktiv || isUpDown || isPreiseRefreshAktiv || isLoading
                    || isChipPolling || isMBAktiv) {
                return;
            }

            if (txtEingabe.Text.Length > 0) {
                double d = 0d;

                if (double.TryParse(txtEingabe.Text, out d)) {
                    // Math.Round before the cast keeps binary fractions from losing a cent. A
                    // product that lands just below a whole number is rounded up first, where a
                    // bare cast would truncate it.
                    long lWrite = (long)Math.Round(d * 100, 0);
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), string.Format("{0:D16}", lWrite), _MKD.WS);
                } else {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), _MKD.WS);
                }
            } else {
                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), _MKD.WS);
            }

            // isClosingOK is set before every Close in this file, so the form can tell a
            // deliberate close from any other close.
            isClosingOK = true;
            Close();
        }

        /// <summary>
        /// Digit-pad handler. It edits txtEingabe by focusing it and sending the button text as a
        /// keystroke, so the caret position decides where the character lands.
        /// </summary>
        private void btn0_Click(object sender, EventArgs e) {
            try {
                // With Caps Lock on, the click is refused. SendKeys would otherwise send the "X"
                // key's "x" in upper case, and the parsers only split on a lower-case "x".
                if (clsHelpFunc.GetCapsLockStatus()) {
                    MessageBox.Show("Bitte CAPSLOCK auf der Tastatur deaktivieren!");
                    return;
                }

                Button btn = (Button)sender;
                // isNullPressed records that a zero was typed. btnAnzg_Click and
                // btnPushButton_Click clear it again.
                if (btn.Text == "0") isNullPressed = true;

                // "C" clears the entry. Both branches call ResetMengenEingabe, so eingabeMenge
                // does not change the result.
                if (btn.Text == "C") {
                    if (eingabeMenge) {
                        ResetMengenEingabe();
                    } else ResetMengenEingabe();
                    return;
                }

                // darf nicht mit Punkt beginnen
                // bei mehreren Punkten Eingabe ignorieren
                if (btn.Text == "." || btn.Text == ",") {
                    if (txtEingabe.Text.Trim() == string.Empty) {
                        txtEingabe.Focus();
                        return;
                    }

                    // Once a separator is already present, the new one is only accepted in the
                    // article part after "x" when that part is non-empty and still has no
                    // separator. Without "x", a second separator is always dropped.
                    if (txtEingabe.Text.Contains(".") || txtEingabe.Text.Contains(",")) {
                        decimal testDec = default(decimal);
                        if (txtEingabe.Text.Contains("x")) {
                            string[] strSplit = txtEingabe.Text.Split('x');

                            if (strSplit[1].Trim() == string.Empty) {
                                txtEingabe.Focus();
                                return;
                            }

                            if (strSplit[1].Contains(".") || strSplit[1].Contains(",")) {
                                txtEingabe.Focus();
                                return;
                            }
                        } else {
                            if (txtEingabe.Text.Contains(".") || txtEingabe.Text.Contains(",")) {
                                txtEingabe.Focus();
                                return;
                            }
                        }
                    }
                }
            
                // "X" separates quantity from article number. An empty or "0" quantity is first
                // replaced by "1", so "X" alone starts a booking of one piece.
                if (btn.Text == "X") {
                    if (txtEingabe.Text.Trim() == string.Empty || txtEingabe.Text.Trim() == "0") {
                        txtEingabe.Text = "1";
                        txtEingabe.SelectionLength = txtEingabe.Text.Length;
                    }

                    txtEingabe.Focus();

                    // A second "x" is never sent, which keeps the later Split('x') to two parts.
                    if (!txtEingabe.Text.Contains("x"))  SendKeys.Send(btn.Text.ToLower());
                } else {
                    // Focus must come before SendKeys.Send, because the keystroke goes to
                    // whichever control has focus.
                    txtEingabe.Focus();
                    SendKeys.Send(btn.Text);
                }
            } catch (Exception ex) {
                clsLogException lex = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("btnAnzg_Click " + ex.Message);
            }
        }

        /// <summary>
        /// Enter key. It books the entry either as "quantity x article" or as a bare article number
        /// with quantity 1, through WriteBonierungToCode. An empty entry only resets the input.
        /// </summary>
        private void btnAnzg_Click(object sender, EventArgs e) {
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            if (isBonierungAktiv || isStornoAktiv || isUpDown || isPreiseRefreshAktiv || isLoading
                    || isChipPolling) {
                return;
            }

            decimal dVal;
            dVal = default(decimal);

            isNullPressed = false;

            if (string.IsNullOrEmpty(txtEingabe.Text)) {
                ResetMengenEingabe();
            } else {
                try {
                    if (txtEingabe.Text.Contains("x")) {
                        string[] txtSplit = txtEingabe.Text.Split('x');

                        // The quantity part must parse as a decimal and eingabeMenge must be true;
                        // otherwise the entry is discarded. Quantities above 999 are also
                        // discarded, so "1000x5" resets.
                        if (decimal.TryParse(txtSplit[0], out dVal) && eingabeMenge) {
                            if (dVal > 999) {
                                ResetMengenEingabe();
                                return;
                            }
                        } else {
                            ResetMengenEingabe();
                            return;
                        }

                        // Because eingabeMenge is known to be true here, an article part that is
                        // not a whole number always resets the entry.
                        if (!Int64.TryParse(txtSplit[1], out _)) {
                            if (eingabeMenge) {
                                ResetMengenEingabe();
                                return;
                            }
                        }

                        double menge = 0d;
                        string vorzeichen = "+";

                        // A quantity of 0, as in "0x4711", is booked as 1.
                        if (double.Parse(txtSplit[0]) != 0) {
                            menge = double.Parse(txtSplit[0]);
                        } else menge = 1d;

                        // Only the sign is kept in vorzeichen. The amount itself is sent as an
                        // absolute value.
                        if (menge < 0d) vorzeichen = "-";

                        // The quantity is sent in thousandths, rounded. For example, 2.5 becomes
                        // 2500, and -1 becomes 1000 with the sign "-".
                        int iMenge = Math.Abs((int)Math.Round(menge * 1000d));

                        // While fixed side dishes are active, vglMengeFixeBeilagen adds up booked
                        // thousandths against GrenzMengeFixeBeilagen. With a limit of 2000, two
                        // bookings of 1 reach 2000 and are accepted. A third reaches 3000 and is
                        // not booked. Instead, the saved category button (or else the last one) is
                        // clicked again, and the side-dish state is cleared.
                        if (FixeBeilagenAktiv) {
                            vglMengeFixeBeilagen += Convert.ToInt32(iMenge);
                            if (vglMengeFixeBeilagen > GrenzMengeFixeBeilagen) {
                                if (FixeBeilagenSpartenButton != null) bsparte_Click(FixeBeilagenSpartenButton, new EventArgs()); else bsparte_Click(letzterSpartenButton, new EventArgs());
                                ResetMengenEingabe();
                                FixeBeilagenAktiv = false;
                                GrenzMengeFixeBeilagen = 0;
                                vglMengeFixeBeilagen = 0;
                                return;
                            }
                        }
                        // Set just before the request is written, so further clicks are blocked
                        // while this booking is processed.
                        isBonierungAktiv = true;

                        // The article number is sent as 13 digits with leading zeros. The part
                        // after "x" was checked above as a whole number.
                        string Artnummer = string.Format("{0:D13}", Int64.Parse(txtSplit[1]));
                        WriteBonierungToCode(vorzeichen, iMenge, Artnummer, string.Empty, 0);

                        ResetMengenEingabe();
                    } else {
                        // A bare entry must be a whole number. Anything else, including a decimal,
                        // just clears the entry.
                        long luids = 0L;
                        if (!Int64.TryParse(txtEingabe.Text, out luids)) {
                            ResetMengenEingabe();
                            return;
                        }

                        // For example, "4711" becomes "0000000004711".
                        string Artnummer = string.Format("{0:D13}", Int64.Parse(txtEingabe.Text));
                        double menge = 1d;
                        string vorzeichen = "+";
                        // A bare article number is booked with a quantity of 1.
                        int iMenge = Math.Abs((int)(menge * 1000d));

                        // Same side-dish limit check as the quantity branch, counting this booking
                        // as 1000 thousandths.
                        if (FixeBeilagenAktiv) {
                            vglMengeFixeBeilagen += Convert.ToInt32(iMenge);
                            if (vglMengeFixeBeilagen > GrenzMengeFixeBeilagen) {
                                if (FixeBeilagenSpartenButton != null) bsparte_Click(FixeBeilagenSpartenButton, new EventArgs()); else bsparte_Click(letzterSpartenButton, new EventArgs());
                                ResetMengenEingabe();
                                FixeBeilagenAktiv = false;
                                GrenzMengeFixeBeilagen = 0;
                                vglMengeFixeBeilagen = 0;
                                return;
                            }
                        }

                        WriteBonierungToCode(vorzeichen, iMenge, Artnummer, string.Empty, 0);

                        ResetMengenEingabe();
                    }
                } catch (Exception ex) {
                    clsLogException lex = new clsLogException(ex, clsVariablen.Workstation);
                    MessageBox.Show("btnAnzg_Click " + ex.Message);
                }
            }
        }

        /// <summary>
        /// Leaves programming mode. It shows the panels and list that button "24" hid, hides the
        /// programming buttons, and turns off delete mode.
        /// </summary>
        private void btnPGMBack_Click(object sender, EventArgs e) {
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
            _delArtikel = false;

            bPgm = false;
            btnPGM.BackColor = Color.BlanchedAlmond;
            isAddArtikelAktiv = false;

            // Restores the collect button's text and tag that button "24" saved in btnText and
            // btnTag on entering programming mode.
            btnSammeln.Text = btnText;
            btnSammeln.Tag = btnTag;

            // Writes the same "24" key code that btnPushButton_Click writes when programming mode
            // starts.
            KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR24", _MKD.WS);

            // The idle timer tmTg is re-armed only if a table timeout is configured, or a
            // manual-login timeout with the lock inactive or deactivated. vglDateTime restarts the
            // measured interval from now.
            if (_MKD.KasseDaten.Tischnachxminutenverlassen > 0 || (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0
                    && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated))) {
                tmTg.Enabled = true;
                vglDateTime = DateTime.Now;
            }
        }

        /// <summary>
        /// Central handler for all numbered function buttons. textNR picks the action. Most actions
        /// end in the shared tail, which closes the window when textboxFocus is still true and then
        /// writes "PBTXTNR" with the button code. Codes 14, 29 and 35 skip that tail, and codes 15
        /// and 36 return early when an amount is entered.
        /// </summary>
        private void btnPushButton_Click(object sender, EventArgs e) {
            bool textboxFocus = true;
            bool nurClose = false;

            string textNR = GetOnlyNrButton(sender);
            Button btn = (Button)sender;

            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) return;
            if (isBonierungAktiv || isStornoAktiv || isUpDown || isPreiseRefreshAktiv || isLoading || lockReadChip
                    || isChipPolling || isMBAktiv) {
                return;
            }

            // clsVariablen.isButtonAktiv is set by the closing path below, so a second button
            // press after the window starts closing is ignored.
            if (clsVariablen.isButtonAktiv) return;

            if (string.IsNullOrEmpty(textNR)) return;

            // Stamps the time of this flag-producing press in vglDateTimeFlags.
            vglDateTimeFlags = DateTime.Now;

            isNullPressed = false;
            DisablePollingModeChipLeser(); // wegen Upload_Flags muss ChipLeser stoppen

            // Codes 22, 19, 18, 28 and 30 only proceed when no booking is in progress. They then
            // claim isBonierungAktiv and keep the window open.
            if (textNR == "22") {
                // Sonderausgang - Sammeln
                if (isBonierungAktiv) {
                    return;
                } else {
                    isBonierungAktiv = true;
                    isSammelnAktiv = true;
                    textboxFocus = false;
                }
            }

            if (textNR == "19") {
                // Sonderausgang - R-Bon
                if (isBonierungAktiv) return;
                else {
                    textboxFocus = false;
                    isBonierungAktiv = true;
                }
            }

            // Code 12 claims isBonierungAktiv without checking it first.
            if (textNR == "12") {
                // Sonderausgang - R-Bon ohne Mehrwertsteuer
                isBonierungAktiv = true;
            }

            // Weight article: the entry is sent in thousandths as sign, "|" and 8 digits. For
            // example, 1.25 becomes "+|00001250" and -0.5 becomes "-|00000500". An empty or
            // unparseable entry sends "+|00000000".
            if (textNR == "10") {
                // GEWICHTSARTIKEL
                double tmpEingabe = 0d;
                double.TryParse(txtEingabe.Text, out tmpEingabe);

                if (tmpEingabe != 0) {
                    double dWert = 0d;
                    string vorzeichen = "+";
                    dWert = tmpEingabe;
                    if (dWert < 0) vorzeichen = "-";

                    int iWert = Math.Abs((int)(dWert * 1000d));
                    string strWert = vorzeichen + "|" + string.Format("{0:D8}", iWert);

                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, strWert, _MKD.WS);

                } else {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, "+|00000000", _MKD.WS);
                }
                textboxFocus = false;
            } else if (textNR == "11") {
                // Zeile holen für Bonierung
                if (lstPositionen.SelectedItems.Count > 0) {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), GetZeilenummer(), _MKD.WS);
                } else {
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), "01", _MKD.WS);
                }
            } else if (textNR == "14") {
                // ZwischenSumme -> bonierter Preise
                textboxFocus = true;
                // The subtotal amount comes from the entry when it is positive, otherwise from
                // lblEingabeOK, otherwise "00000000". It is sent in thousandths with 8 digits, so
                // 12.5 becomes "00012500". textboxFocus is forced true, so the window always
                // closes afterwards.
                double dVal = 0d;
                double.TryParse(txtEingabe.Text, out dVal);

                if (dVal > 0.00) {
                    isBonierungAktiv = true;
                    double dWert = 0d;
                    dWert = double.Parse(txtEingabe.Text);
                    int iWert = (int)(dWert * 1000d);
                    
                    string strWert = string.Format("{0:D8}", iWert);
                    KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, strWert, _MKD.WS);

                } else {
                    // über lblEingabeOK
                    double labelVal = 0;
                    if (double.TryParse(lblEingabeOK.Text, out labelVal)) {
                        if (labelVal > 0.00) {
                            isBonierungAktiv = true;
                            double dWert = 0;
                            dWert = labelVal;
                            int iWert = (int)(dWert * 1000);
                            string strWert = string.Format("{0:D8}", iWert);
                            KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, strWert, _MKD.WS);
                        } else {
                            KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, "00000000", _MKD.WS);
                        }
                    } else {
                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, "00000000", _MKD.WS);
                    }
                }

                if (textboxFocus) {
                    isClosingOK = true;
                    Close();
                }
            } else {
                if (textNR == "13") {
                    // Offen
                    textboxFocus = true;
                }
                // Direct open price: a positive entry is sent in thousandths with 8 digits, and
                // the window closes at once. For example, 4.9 becomes "00004900". Without a
                // positive entry, isBonierungAktiv stays set and the shared tail sends the bare
                // key code.
                if (textNR == "15") {
                    // OffenDirekt
                    isBonierungAktiv = true;
                    double eingabe = 0d;
                    double.TryParse(txtEingabe.Text, out eingabe);

                    if (eingabe > 0d) {
                        double dWert = 0d;
                        dWert = double.Parse(txtEingabe.Text);

                        // Rounding to 3 decimals before the cast stops a product just under a
                        // whole number from being truncated one thousandth low.
                        int iWert = Math.Abs((int)Math.Round(eingabe * 1000, 3));
                        string strWert = string.Format("{0:D8}", iWert);

                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, strWert, _MKD.WS);
                        ResetMengenEingabe();

                        isClosingOK = true;
                        Close();

                        return;
                    }
                }
                // Same as code 15, written with key code 36.
                if (textNR == "36") {
                    // OffenDirektBew
                    isBonierungAktiv = true;
                    double eingabe = 0d;
                    double.TryParse(txtEingabe.Text, out eingabe);

                    if (eingabe > 0d) {
                        double dWert = 0d;
                        dWert = double.Parse(txtEingabe.Text);

                        int iWert = Math.Abs((int)Math.Round(eingabe * 1000, 3));
                        string strWert = string.Format("{0:D8}", iWert);

                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, strWert, _MKD.WS);
                        ResetMengenEingabe();

                        isClosingOK = true;
                        Close();

                        return;
                    }
                }
                if (textNR == "18") {
                    // Sonderausgang - Retouren
                    if (isBonierungAktiv) return;
                    else {
                        isBonierungAktiv = true;
                        textboxFocus = false;
                    }
                }
                // Toggles programming mode through clsVariablen.IsPgmModus. Entering it saves the
                // collect button's text and tag, shows the programming buttons, hides the booking
                // panels and stops the idle timer. textboxFocus is false, so the window stays open
                // and the shared tail still writes the key code.
                if (textNR == "24") {
                    // Programmiermodus
                    textboxFocus = false;
                    isBonierungAktiv = true; 
                    bPgm = true;

                    if (!clsVariablen.IsPgmModus) {
                        bPgmSparteClick = true;

                        clsVariablen.IsPgmModus = true;

                        Button PgmButton = (Button)sender;
                        PgmButton.BackColor = Color.Red;

                        btnText = btnSammeln.Text;
                        // Tag must already be set on btnSammeln; ToString on a null Tag would
                        // throw here.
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
                    } else {
                        bPgm = false;

                        Button PgmButton = (Button)sender;
                        PgmButton.BackColor = Color.BlanchedAlmond;

                        btnSammeln.Text = btnText;
                        btnSammeln.Tag = btnTag;
                    }
                }
                if (textNR == "31") {
                    // Artikelstamm
                    textboxFocus = false;
                }
                if (textNR == "32") {
                    textboxFocus = true;
                }
                if (textNR == "34") {
                    // OffenBew
                    textboxFocus = true;
                }
                // Toggles VAT mode between "Mwst: 1" and "Mwst: 2". Red marks mode 2. The colour
                // before switching is kept in vglButtonColor so it can be put back.
                if (textNR == "27") {
                    // MWST
                    textboxFocus = false;

                    if (btnMwst.BackColor == Color.Red) {
                        btnMwst.BackColor = vglButtonColor;
                        btnMwst.Text = "Mwst: 1";
                    } else {
                        Button mwstButton = (Button)sender;
                        mwstButton.Text = "Mwst: 2";
                        vglButtonColor = mwstButton.BackColor;
                        mwstButton.BackColor = Color.Red;
                    }
                }
                if (textNR == "28") {
                    // Jetzt Holen / Fertig
                    if (isBonierungAktiv) return;
                    else {
                        isBonierungAktiv = true;
                        textboxFocus = false;
                    }
                }
                // Chip manager. It opens a dialog and, on OK, writes its result as CHIPSTATUS with
                // polling flagged as active. On any other result, polling mode is re-enabled. This
                // path skips the shared tail, so no PBTXTNR key is written.
                if (textNR == "29") {
                    // Chipmanager
                    frmShowDboxChipManuell wfrmChipManuell = new frmShowDboxChipManuell(this._MKD);
                    if (wfrmChipManuell.ShowDialog() == DialogResult.OK) {
                        isChipPolling = true; 
                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS", wfrmChipManuell.Uebergabe, _MKD.WS);
                    } else {
                        isChipPolling = false;
                        SetPollingModeChipLeser();
                    }

                    txtEingabe.Focus();
                    textboxFocus = false;
                } else {
                    // Chip debit. With reader types "G" or "A", the window closes. Otherwise it
                    // stays open, chip-reader timer tgChipleser and btnZwBon are disabled, and a
                    // booking is marked active. nurClose makes the tail write code "20" itself
                    // rather than the value from GetTextNrButton.
                    if (textNR == "20") {
                        // CHIP-Abbuchung
                        if (_MKD.KasseDaten.Chipleser == "G" || _MKD.KasseDaten.Chipleser == "A") {
                            textboxFocus = true;
                            btnZwBon.Enabled = true;
                        } else {
                            textboxFocus = false;
                            this._MKD.KasseDaten.IsChipButtonBoniersystem = true;
                            tgChipleser.Enabled = false;
                            btnZwBon.Enabled = false;

                            if (_MKD.KasseDaten.ChipPolling) {
                                isChipButtonPressed = true;
                                lblChip.Text = "CHIP wird abgebucht";
                            }
                            isBonierungAktiv = true;
                        }
                        nurClose = true;
                    }
                    if (textNR == "30") {
                        // => Mehrfachbon
                        if (isBonierungAktiv) return;
                        else {
                            isBonierungAktiv = true;
                            isMBAktiv = true;
                            textboxFocus = false;
                        }
                    }
                    // Quantity factor: it toggles btnZoom between red and its normal colour,
                    // writes key 35 and keeps the window open. Like other booking keys, it is
                    // refused while a booking is active.
                    if (textNR == "35") {
                        // Mengenfaktor Button
                        // => Karte nicht schließen
                        if (isBonierungAktiv) return;

                        isBonierungAktiv = true;

                        if (btnZoom.BackColor == Color.BlanchedAlmond) {
                            btnZoom.BackColor = Color.Red;
                        } else {
                            btnZoom.BackColor = Color.BlanchedAlmond;
                        }
                        textboxFocus = false;

                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, _MKD.WS);
                        txtEingabe.Focus();
                    } else {
                        txtEingabe.Focus();

                        // The window closes before the key file is written below. The write still
                        // runs after Close returns, and isButtonAktiv blocks further button
                        // presses in the meantime.
                        if (textboxFocus) {
                            clsVariablen.isButtonAktiv = true;
                            tmTg.Enabled = false;
                            isClosingOK = true;
                            Close();
                        }

                        // With reader type "Z" and clsVariablen.ChipNurUidlesen set, the chip is
                        // read here directly and its data are written as CHIPSTATUS2 instead of a
                        // PBTXTNR key. A failed poll writes nothing and shows no message. A failed
                        // read asks the user to try again.
                        if (_MKD.KasseDaten.Chipleser == "Z" && clsVariablen.ChipNurUidlesen && textNR == "20") {
                            if (clsVariablen.m_ChipKaufmann != null) {
                                if (clsVariablen.m_ChipKaufmann.Poll() == IKaufmannActiveXLeser.Mr1ErrorResults.Mr1NoErr) {
                                    if (clsVariablen.m_ChipKaufmann.ReadChipInfo() == IKaufmannActiveXLeser.Mr1ErrorResults.Mr1NoErr) {
                                        KassePelrivexFilePCOM.WriteKasseFile("CHIPSTATUS2", clsVariablen.m_ChipKaufmann.GetUebergabeString(), _MKD.WS);
                                        // Blocks the UI thread for 100 ms after the chip data are
                                        // written.
                                        Thread.Sleep(100);
                                    } else {
                                        MessageBox.Show("Fehler beim Lesen der Chipdaten, bitte nochmals probieren!");
                                    }
                                }
                            }
                        }
                        else {
                            if (nurClose) {
                                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + textNR, _MKD.WS);
                                nurClose = false;
                            } else {
                                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), _MKD.WS);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Closes the window from outside this form. The idle timer is stopped first so it cannot
        /// fire during closing.
        /// </summary>
        public void CloseBonierfenster() {
            tmTg.Enabled = false;
            isClosingOK = true;
            Close();
        }

        /// <summary>
        /// Cancels the selected list line by sending its line number. Without a selection, only the
        /// entry is cleared. isStornoAktiv blocks repeats and is not cleared here.
        /// </summary>
        private void btnSto_Click(object sender, EventArgs e) {
            try {
                if (!isStornoAktiv) {
                    // Artikel geholt und in der ListView gefunden
                    if (lstPositionen.SelectedItems.Count > 0) {
                        isStornoAktiv = true;

                        // With only one line left, iPosIndex is set to -1 so no position is kept
                        // after that line is cancelled.
                        if (lstPositionen.Items.Count == 1) {
                            iPosIndex = -1;
                        }

                        KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(sender), GetZeilenummer(), _MKD.WS);
                    }
                    ResetMengenEingabe();
                }
            } catch (Exception ex) {
                clsLogException lex = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("btnSto_Click " + ex.Message);
            } finally {
                // Focus returns to the entry field on every path, including after an error.
                txtEingabe.Focus();
            }
        }

        /// <summary>
        /// Requests one page up. isUpDown blocks further page requests and the other guarded
        /// buttons until it is reset.
        /// </summary>
        private void btnAuf_Click(object sender, EventArgs e) {
            if (!isUpDown) {
                isUpDown = true;
                KassePelrivexFilePCOM.WriteKasseFile("PGUP", _MKD.WS);
            }
        }

        private void btnDown_Click(object sender, EventArgs e) {
            if (!isUpDown) {
                isUpDown = true;
                KassePelrivexFilePCOM.WriteKasseFile("PGDN", _MKD.WS);
            }
        }

        /// <summary>
        /// Toggles the sign of a plain entry. An entry containing "x" is not changed; the caret
        /// only moves to the end. The first "-" found is removed, otherwise "-" is prefixed, so
        /// "12" becomes "-12". An empty entry gets "-" typed in by keystroke.
        /// </summary>
        private void btnPlusMinus_Click(object sender, EventArgs e) {
            if (txtEingabe.Text.Contains("x")) {
                txtEingabe.SelectionStart = txtEingabe.Text.Length;
                txtEingabe.Focus();
            } else if (txtEingabe.Text.Contains("-")) {
                txtEingabe.Text = txtEingabe.Text.Remove(txtEingabe.Text.IndexOf("-"), 1);
                txtEingabe.SelectionStart = txtEingabe.Text.Length;
                txtEingabe.Focus();
            } else {
                if (txtEingabe.Text.Trim() != string.Empty) {
                    txtEingabe.Text = txtEingabe.Text.Insert(0, "-");

                    txtEingabe.SelectionStart = txtEingabe.Text.Length;
                    txtEingabe.Focus();
                } else {
                    txtEingabe.Focus();
                    SendKeys.Send("-");
                }
            }
        }

        /// <summary>
        /// Category button handler. It highlights the pressed button, tracks the side-dish category
        /// that goes with it, and either shows subcategories or asks for the category's prices with
        /// "PREISE?". Any click first clears the fixed-side-dish limit counters, even when the
        /// click is then ignored.
        /// </summary>
        private void bsparte_Click(object sender, EventArgs e) {
            GrenzMengeFixeBeilagen = 0;
            FixeBeilagenAktiv = false;
            vglMengeFixeBeilagen = 0;

            int pos = 0;

            // When CheckCodeMaskeFile returns true, nothing else happens.
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS)) {
            } else {
                // While busy, the click is dropped and the active flags are written to the log,
                // for example "Variablen aktiv isBonierungAktiv isLoading".
                if (isBonierungAktiv || isPreiseRefreshAktiv || isLoading) {
                    string sData = string.Empty;

                    if (isBonierungAktiv) sData = "isBonierungAktiv";
                    if (isPreiseRefreshAktiv) sData += " isPreisRefreshaktiv";
                    if (isLoading) sData += " isLoading";
                    WriteLog.WriteLogFileOM("Variablen aktiv " + sData);
                } else {
                    Button b = (Button)sender;

                    // Remembered so the side-dish limit check in btnAnzg_Click can return to this
                    // category.
                    FixeBeilagenSpartenButton = b;

                    // pos marks progress through this method and is shown in the error message
                    // when an exception occurs.
                    pos = 1;

                    string sOutput = b.Tag.ToString();

                    pos = 2;

                    if (bPgm) bPgmSparteClick = true; else bPgmSparteClick = false;

                    isFixeBeilagen = false;
                    // The side-dish flag only survives when it was already set and this is again
                    // the side-dish button (tag "6"). Any other category clears it.
                    if (!SpartenButtonBeilagePressed || !(sOutput == "6")) {
                        SpartenButtonBeilagePressed = false;
                    }

                    try {
                        // The side-dish button maps to the side dishes of the current category in
                        // beilproSparte, or to "BEIL" when none is known. Pressing it a second
                        // time returns to the category saved in letzterSpartenButtonBeil, through
                        // a recursive click.
                        if (sOutput == "6") {
                            if (string.IsNullOrEmpty(beilproSparte)) {
                                sOutput = "BEIL";
                            } else {
                                sOutput = beilproSparte;
                            }

                            if (SpartenButtonBeilagePressed) {
                                if (letzterSpartenButtonBeil != null) {
                                    bsparte_Click(letzterSpartenButtonBeil, new EventArgs());
                                    SpartenButtonBeilagePressed = false;
                                    // This return still runs the finally block below.
                                    return;
                                }
                            } else SpartenButtonBeilagePressed = true;
                        } else {
                            // For other buttons, the side-dish category comes from hashproUSp when
                            // present, otherwise from hashproSp. When neither has the tag, the
                            // current subcategory's side dishes in beilSubSparte are used, or
                            // none.
                            if (hashproSp.ContainsKey(sOutput) || hashproUSp.ContainsKey(sOutput)) {
                                if (hashproUSp.ContainsKey(sOutput)) {
                                    beilproSparte = hashproUSp[sOutput].ToString();
                                } else {
                                    beilproSparte = (hashproSp[sOutput].ToString());
                                    pos = 9;
                                }
                            } else {
                                if (!String.IsNullOrEmpty(beilSubSparte)) beilproSparte = beilSubSparte;
                                else beilproSparte = string.Empty;

                                pos = 10;
                            }
                        }
                        // The previous category button gets the card colours back before the new
                        // one turns red, so only one button is highlighted.
                        if (letzterSpartenButton != null) {
                            letzterSpartenButton.BackColor = KartenBackColor;
                            letzterSpartenButton.ForeColor = KartenForeColor;
                            pos = 13;
                        }
                        
                        b.BackColor = Color.Red;
                        pos = 14;

                        letzterSpartenButton = b;
                        // letzterSpartenButtonBeil is not updated while side dishes are shown, so
                        // a second side-dish press returns to the real category.
                        if (!SpartenButtonBeilagePressed) letzterSpartenButtonBeil = b;
                        pos = 15;

                        // "PREVIOUS" goes back to the top-level categories of the current card and
                        // forgets the subcategory.
                        if (sOutput == "PREVIOUS") {
                            DisplaySparten(aktKarte, true);
                            beilSubSparte = string.Empty;

                            pos = 16;
                        } else {
                            if (CheckSubSparten(aktKarte, sOutput)) {
                                letzterUntergruppenButton = b;
                                DisplaySubSparten(aktKarte, sOutput);
                                beilSubSparte = beilproSparte;
                                pos = 17;
                            } else {
                                // The category and the first page are noted, and
                                // isPreiseRefreshAktiv blocks further category clicks until the
                                // prices have been refreshed.
                                arSparteDisp = sOutput;
                                arNextSite = false;
                                isPreiseRefreshAktiv = true;
                                pos = 18;

                                KassePelrivexFilePCOM.WriteKasseFile("PREISE?", sOutput, this._MKD.WS);
                                pos = 19;
                            }
                        }
                    } catch (Exception ex) {
                        clsLogException lex = new clsLogException(ex, clsVariablen.Workstation);
                        MessageBox.Show(ex.Message + " Position: " + pos.ToString() + "Sparte: " + sOutput);
                    } finally {
                        // The highlighted category button is published in
                        // clsVariablen.BonierSparteButton on every path, including after errors.
                        if (letzterSpartenButton != null) {
                            clsVariablen.BonierSparteButton = letzterSpartenButton;
                            pos = 17;
                        }
                        txtEingabe.Focus();
                    }
                }
            }
        }

        /// <summary>
        /// Updates the table number and table total labels from the booked-item records, where
        /// fields are separated by "|". TINR records set the table number, and the first other
        /// record sets the total and ends the loop. Records after it are not read.
        /// </summary>
        private void RefreshSuTisch_Explicit() {
            try {
                foreach (string s in _MKD.KasseDaten.ListeBonierteArtikel) {
                    string[] recSplit = s.Split('|');

                    if (recSplit[0].Contains("TINR")) {
                        // Field 1 holds the table number in hundredths, so "1250" is shown as
                        // "12.50" in the current culture's format.
                        decimal tmpDec = Math.Round(decimal.Parse(recSplit[1]) / 100, 2);
                        lblTischnummer.Text = string.Format("{0:F2}", tmpDec);
                    } else {
                        // Field 11 is the sign and field 12 the total in hundredths. For example,
                        // "-" with "1999" shows -19.99 in red, while "+" with "1999" shows 19.99
                        // in green. When the list has only TINR records, the total label is left
                        // unchanged.
                        string mmOrPlu = recSplit[11];
                        double dSumme = double.Parse(recSplit[12]) / 100;

                        if (mmOrPlu == "-") {
                            dSumme *= -1;
                            lblSuTisch.ForeColor = Color.Red;
                        } else {
                            lblSuTisch.ForeColor = Color.Green;
                        }
                        lblSuTisch.Text = clsHelpFunc.FormatDouble2(dSumme);
                        break;
                    }
                }
            } catch (Exception ex) {
                clsLogException lex = new clsLogException(ex, clsVariablen.Workstation);
                // Any parse or index error shows clsVariablen.SetToNull2NachKomma as the total.
                lblSuTisch.Text = clsVariablen.SetToNull2NachKomma;
            }
        }
        #endregion ClassProperties
    }
}
