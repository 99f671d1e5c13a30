/*
 * Runs the edit mode for one booked position and the modal dialogs, refresh callbacks,
 * position-list handling, idle timer and on-screen keyboard of the booking form. Input arrives as
 * pipe-separated text in _MKD.KasseDaten.Daten2, which is split into form fields and labels. User
 * actions go back to the till as command strings through KassePelrivexFilePCOM.WriteKasseFile, for
 * example "SELECT", "ITEMBON", "SPLITTEN", "LOERETR" and "C". Activity flags such as
 * isBonierungAktiv, isStornoAktiv, isUpDown and isChipPolling decide whether RefreshBonierungen
 * reloads the list, and its finally block clears them all afterwards. Most dialog openers stop
 * keyboardhook and tmTg without restarting them; RefreshPreise, RefreshBonierungen, the Activated
 * handler and ShowArDisp start the hook again.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MouseKeyboardLibrary;
using WindowsInput;
using System.Management;
// IF Kaufmann
using MaskeIFKaufmann;
using kakomm;
using System.Drawing.Printing;
using ReportMRT.Global;
using BtrvAccessIxvaza.class_provider;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {
        /// <summary>
        /// Field 0 of Daten2 is a string of '1'/'0' flags, and its first nine characters each
        /// unlock one edit control. Fields 1 to 9 fill the labels and boxes, so Daten2 must have at
        /// least ten fields and field 0 at least nine characters. Any exception is logged and
        /// shown. Every control is disabled first, so only the flags that are set turn controls
        /// back on.
        /// </summary>
        public void ShowDboxAenderung()
        {
            // The lock timer stays off until btnEditAbbrechen_Click turns it back on.
            // bNoPollingKey stays true until the finally block of RefreshBonierungen clears it.
            if (_MKD.KasseDaten.SchlossAktiviert)
            {
                // -- Scholsstimer deaktivieren während Tisch geöffnet
                _MKD.KasseDaten.TmSchlossTimer.Enabled = false;
                clsVariablen.bNoPollingKey = true;
            }
            try
            {
                // The hook is not restarted here. It runs again only when RefreshPreise,
                // RefreshBonierungen or the Activated handler starts it.
                keyboardhook.Stop();
                SetAenderungVisible(false);
                tmTg.Enabled = false;
                //
                // Wenn bereits eine Selection statt findet dann würde dann doppelt aufgerufen
                // nur bei Scrolling auslösen
                if (!isEditSelected)
                    RefreshBonierteArtikel(true);

                // The flag is used up here. lstPositionen_Click sets it after it sends "SELECT",
                // so the refresh above is skipped only once after a list click in edit mode.
                isEditSelected = false;
                //

                isAenderungWasAktiv = true;
                btnZoom.Visible = false;

                // Komponenten setzen
                txtEditRetr.Enabled = false;
                txtEditMenge.Enabled = false;
                txtEditPreis.Enabled = false;
                txtEditBez.Enabled = false;
                cboEditPreis.Enabled = false;
                btnEditSplitten.Enabled = false;
                btnEditZimmer.Enabled = false;
                btnEditRetrLoeschen.Enabled = false;
                cboEditBonsort.Enabled = false;


                // Daten der gewählten Position ins Formfeld übergeben
                // Lab-Ausgabe: Boni-Editier-Form
                string vorz;
                // Fields are used by index 0 to 9. If there are fewer fields, an
                // IndexOutOfRangeException goes to the catch below and the form stays with
                // everything disabled.
                string[] posData = _MKD.KasseDaten.Daten2.Split('|');

                // Retour
                char[] erlaubt = posData[0].ToString().ToCharArray();
                // The returns box also becomes extBoxAend, the target that btnSpace_Click types
                // into with the on-screen keyboard.
                if (erlaubt[0] == '1')
                {
                    txtEditRetr.Enabled = true;
                    extBoxAend = txtEditRetr;
                }

                // Menge editieren oder nicht
                if (erlaubt[1] == '1')
                {
                    txtEditMenge.Enabled = true;
                }

                // Preis editieren
                if (erlaubt[2] == '1')
                {
                    txtEditPreis.Enabled = true;
                }

                // Bezeichnung ändern
                if (erlaubt[3] == '1')
                {
                    txtEditBez.Enabled = true;
                }

                // Aufräggeilen bei laufender Küche
                if (erlaubt[4] == '1')
                {
                    btnEditSplitten.Enabled = true;
                }

                // Preisebenenauswahl
                if (erlaubt[5] == '1')
                {
                    cboEditPreis.Enabled = true;
                }

                // Gebuchtes Zimmer
                if (erlaubt[6] == '1')
                {
                    btnEditZimmer.Enabled = true;
                }

                // Retourenerfassung
                if (erlaubt[7] == '1')
                {
                    btnEditRetrLoeschen.Enabled = true;
                }

                // Prüfung ob Sortimentsebenenauswahl erlaubt ist
                if (erlaubt[8] == '1')
                {
                    // Only here is the sorting combo filled from SelectTableBonsortierung. Entries
                    // are added in list order after the old items are cleared.
                    cboEditBonsort.Enabled = true;
                    cboEditBonsort.Items.Clear();
                    List<string> bonsorlist = SelectTableBonsortierung();
                    if (bonsorlist.Count > 0)
                    {
                        if (bonsorlist != null) foreach (string bonsortierung in bonsorlist)
                            {
                                cboEditBonsort.Items.Add(bonsortierung);
                            }
                        try
                        {
                            // A non-numeric sorting field throws, and the catch below disables the
                            // combo and empties it. A number is first shown bare and then replaced
                            // by the list entry that starts with the number followed by "-"; if
                            // several match, the last one wins.
                            cboEditBonsort.Text = int.Parse(posData[9].Trim()).ToString();

                            // Anzeige aus Liste vereinheitlichen
                            foreach (string liste in bonsorlist)
                            {
                                if (liste.StartsWith(int.Parse(posData[9].Trim()).ToString() + "-"))
                                {
                                    cboEditBonsort.Text = liste;
                                }
                            }
                        }
                        catch
                        {
                            cboEditBonsort.Enabled = false;
                            cboEditBonsort.Text = string.Empty;
                        }
                    }
                    else
                    {
                        // An empty sorting list disables the combo even though its flag allowed
                        // editing.
                        cboEditBonsort.Enabled = false;
                        cboEditBonsort.Text = string.Empty;
                    }
                }
                else
                {
                    // When sorting may not be edited, the raw number is kept in Tag and nothing is
                    // shown in the combo.
                    cboEditBonsort.Text = string.Empty;
                    cboEditBonsort.Tag = posData[9].Trim();
                }

                // BOnieren Preisfeld
                lblEditPreis.Text = posData[1].Trim();
                // An empty price-level field shows the word "Preis" as a placeholder. Otherwise
                // the level text from field 2 is shown.
                if (string.IsNullOrEmpty(posData[2].Trim()))
                {
                    cboEditPreis.Text = "Preis";
                }
                else
                {
                    cboEditPreis.ResetText();
                    cboEditPreis.Text = posData[2].Trim();
                }

                // Anderungsform
                txtEditRetr.Text = posData[3].Trim();
                vorz = posData[4].Trim();

                // Field 5 holds the quantity in thousandths without a sign, and field 4 holds the
                // sign. For example, "2500" with "-" gives -2.5. Text that cannot be parsed gives
                // 0.
                double dMenge = 0;
                double dRealMenge = 0;
                if (double.TryParse(posData[5].Trim(), out dMenge))
                {
                    dRealMenge = dMenge / 1000;
                }
                else dRealMenge = 0;

                if (vorz == "-") dRealMenge *= -1;
                txtEditMenge.Text = clsHelpFunc.FormatDouble3(dRealMenge);
                // The price in field 6 goes to GetFormatedDouble2 untrimmed, while the other
                // fields are trimmed here.
                txtEditPreis.Text = clsHelpFunc.GetFormatedDouble2(posData[6]);
                txtEditBez.Text = posData[7].Trim();


                int intres = 0;
                // The rest label is filled only when field 8 parses as an integer. Otherwise it is
                // cleared.
                if (int.TryParse(posData[8].Trim(), out intres))
                {
                    lblEditRest.Text = (int.Parse(posData[8])).ToString();
                }
                else
                {
                    lblEditRest.Text = string.Empty;
                }

                // The returns box gets the focus even if its flag left it disabled.
                txtEditRetr.Focus();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxAenderung " + ex.Message);
            }
        }
        /// <summary>
        /// With waagegelesen true, it reports a finished scale reading to the open scale dialog.
        /// With false, it shows that dialog again, or it sends "C" to the till when no dialog
        /// object exists.
        /// </summary>
        public void ShowDboxWaageStatus(Boolean waagegelesen)
        {
            try
            {
                if (waagegelesen)
                {
                    // Unlike the else branch, this call does not check showDboxWaage for null. A
                    // null dialog here ends in the catch, which logs it and shows a message.
                    showDboxWaage.WaageGelesen();
                }
                else
                {
                    if (showDboxWaage != null)
                    {
                        showDboxWaage.ShowDboxWaage();
                    }
                    else
                        KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
                }
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
       
        /// <summary>
        /// Opens the DBoxZwRe dialog modally with the till data. The keyboard hook and tmTg stay
        /// off afterwards until a refresh or activation starts them again.
        /// </summary>
        public void ShowDboxZwRe()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                DBoxZwRe showDboxZwRe = new DBoxZwRe(_MKD.KasseDaten);
                showDboxZwRe.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Picks the handheld split dialog DboxMengeSplittH when isHandyModus is set, and
        /// DboxMengeSplitt otherwise. Both get _MKD and run modally.
        /// </summary>
        public void BeilageMenge()
        {
            try
            {
                // Hand Modus
                if (clsVariablen.isHandyModus == true)
                {
                    DboxMengeSplittH showDboxMengeSpltt = new DboxMengeSplittH(_MKD);
                    showDboxMengeSpltt.ShowDialog();
                }
                else
                {
                    DboxMengeSplitt showDboxMengeSpltt = new DboxMengeSplitt(_MKD);
                    showDboxMengeSpltt.ShowDialog();
                }
            }
            catch (Exception)
            {
                // A failure is not logged or shown. It is answered with a "C" cancel to the till
                // for this workstation.
                KassePelrivexFilePCOM.WriteKasseFile("C", clsVariablen.Workstation); // Abbrechen
            }
        }
        /// <summary>
        /// Opens the article dialog DboxPGMArtikel and then relabels btnStorePGMArtikel from its
        /// Uebergabe string. The name is split into up to three lines, followed by a price or unit
        /// line. ResetMengenEingabe always runs at the end.
        /// </summary>
        public void ShowPgm()
        {
            try
            {
                keyboardhook.Stop();
                tmTg.Enabled = false;
                DboxPGMArtikel DBpartikel = new DboxPGMArtikel(_MKD);
                DBpartikel.ShowDialog();

                if (btnStorePGMArtikel != null)
                {
                    if (!string.IsNullOrEmpty(DBpartikel.Uebergabe))
                    {

                        // Uebergabe fields: 0 is the name, 1 and 2 are break positions, and the
                        // price for level PrEbene is at index PrEbene + 3, in hundredths.
                        // int.Parse throws on non-numeric break fields, which goes to the catch.
                        string[] temp = DBpartikel.Uebergabe.Split('|');
                        string neuepreisbez = temp[0].Trim();
                        int vongrenze = int.Parse(temp[1]);
                        int bisgrenze = int.Parse(temp[2]);
                        // teilstellen reads temp[1], the same field as vongrenze, so the first
                        // break position comes from field 1.
                        int teilstellen = int.Parse(temp[1]);

                        // The price is in hundredths. For example, "1250" becomes 12.5 and is
                        // shown as "12.50", with the current culture's decimal separator.
                        double db = (double.Parse(temp[DBpartikel.PrEbene + 3].Trim()) / 100);
                        string pBez = string.Format("{0:F2}", db);


                        // With tiFassung set, a non-empty "einheit" from the tabArtikel rows whose
                        // arnr matches the button's Tag replaces the price line, and the last such
                        // row wins. Single quotes in the Tag are doubled so the DataTable filter
                        // expression stays valid.
                        if (tiFassung == true)
                        {
                            DataRow[] foundRows;
                            foundRows = clsVariablen.tabArtikel.Select("arnr LIKE '" + this.btnStorePGMArtikel.Tag.ToString().Replace("'", "''") + "'");
                            if (foundRows != null)
                            {
                                foreach (DataRow drow in foundRows)
                                {
                                    if (!string.IsNullOrEmpty(drow["einheit"].ToString()))
                                    {
                                        pBez = drow["einheit"].ToString();
                                    }
                                }
                            }

                        }


                        // Break positions are 1-based character positions. A position beyond the
                        // name's length is dropped by setting it to 0.
                        if (neuepreisbez.Length < teilstellen) teilstellen = 0;
                        if (neuepreisbez.Length < bisgrenze) bisgrenze = 0;

                        // && binds tighter than ||. The second break is dropped when there is no
                        // first break, or when it does not lie after the first one. For example,
                        // teilstellen 6 and bisgrenze 4 gives bisgrenze 0.
                        if ((teilstellen == 0) && (bisgrenze > 0) || !(bisgrenze > teilstellen))
                        {
                            bisgrenze = 0;
                        }


                        // With no break, the button shows the trimmed name on one line and the
                        // price or unit below it.
                        if ((teilstellen == 0) && (bisgrenze == 0))
                        {
                            this.btnStorePGMArtikel.Text = neuepreisbez.ToString().Trim() + Environment.NewLine + pBez;
                        }
                        else
                        {
                            // With one break, the line is broken before character teilstellen. For
                            // "Schweinebraten" and teilstellen 8, the first line is "Schwein" and
                            // the second "ebraten", followed by the price line.
                            if ((teilstellen > 0) && (bisgrenze == 0))
                            {
                                if (teilstellen > neuepreisbez.Length)
                                    this.btnStorePGMArtikel.Text = neuepreisbez.ToString().Trim() + Environment.NewLine + pBez;
                                else
                                    this.btnStorePGMArtikel.Text = neuepreisbez.ToString().Substring(0, teilstellen - 1).Trim() +
                                        Environment.NewLine + neuepreisbez.ToString().Substring(teilstellen - 1).Trim() + Environment.NewLine + pBez;
                            }
                            else
                            {
                                // With two breaks, the name becomes three lines. For "ABCDEFGHIJ"
                                // with teilstellen 4 and bisgrenze 7, Surchlaenge is 3, and the
                                // lines are "ABC", "DEF" and "GHIJ".
                                int Surchlaenge = bisgrenze - teilstellen;

                                string Umbruch1 = neuepreisbez.ToString().Substring(0, teilstellen - 1);
                                string Umbruch2 = neuepreisbez.ToString().Substring(teilstellen - 1, Surchlaenge);
                                string Umbruch3 = neuepreisbez.ToString().Substring(bisgrenze - 1);
                                this.btnStorePGMArtikel.Text = Umbruch1.Trim() + Environment.NewLine + Umbruch2.Trim() + Environment.NewLine + Umbruch3.Trim() + Environment.NewLine + pBez;
                            }

                        }

                    }
                }
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
            finally
            {
                // The quantity input is reset even when the dialog returned nothing or relabeling
                // failed.
                ResetMengenEingabe();
            }
        }
        /// <summary>
        /// Every path through the condition clears bPgmSparteClick and redraws the article page for
        /// arSparteDisp and arNextSite. Afterwards it ends the loading and price-refresh state,
        /// restarts the keyboard hook and sets the chip reader's polling mode again.
        /// </summary>
        public void RefreshPreise()
        {
            try
            {
                if (bPgm == false || bPgmSparteClick == true)
                {
                    bPgmSparteClick = false;
                    this.DisplayArtikel(arSparteDisp, arNextSite);
                }
                else
                {
                    if (bPgm == true)
                    {
                        bPgmSparteClick = false;
                        this.DisplayArtikel(arSparteDisp, arNextSite);
                    }
                }
                isLoading = false;
                this.keyboardhook.Start();
                isPreiseRefreshAktiv = false;
                SetPollingModeChipLeser();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// The booked list is reloaded only when a storno, a booking, an up/down move or a chip
        /// poll is in progress, or when forceRefreshBonierungen requests it. The finally block
        /// always resets reader and action state, even when no reload happened.
        /// </summary>
        public void RefreshBonierungen()
        {
            try
            {
                // By De Morgan this reads: isStornoAktiv, isBonierungAktiv, isUpDown or
                // isChipPolling is true. The force flag is cleared before the reload, so it
                // triggers only one refresh.
                if (!((isStornoAktiv == false) && (isBonierungAktiv == false) && (isUpDown == false) && (isChipPolling == false))
                    || clsVariablen.forceRefreshBonierungen)
                {
                    clsVariablen.forceRefreshBonierungen = false;
                    RefreshBonierteArtikel(false);
                }
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
            finally
            {
                // A chip button press that was handled while polling is reset here, and the reader
                // goes back to polling mode.
                if (isChipButtonPressed && _MKD.KasseDaten.ChipPolling)
                {
                    chipPres = false;
                    isChipButtonPressed = false;
                    SetPollingModeChipLeser();
                    vglchipbenutzer = 0;
                }
                // The Chipleser code selects which reader is restarted: "C" the order card, "P"
                // the NFC reader, "S" the m_ChipSipass reader and "F" the ACR reader, which also
                // sets the ready label. "B" and unknown codes restart none.
                switch (_MKD.KasseDaten.Chipleser.Trim())
                {
                    case "C":
                        if (clsVariablen.Ordercard != null)
                            clsVariablen.Ordercard.StartReader();
                        break;
                    case "P":
                        if (clsVariablen.NfcReader != null)
                            clsVariablen.NfcReader.StartReader();
                        break;
                    case "S":
                        if (clsVariablen.m_ChipSipass != null)
                            clsVariablen.m_ChipSipass.StartReader();
                        break;
                    case "B":
                        break;
                    case "F":
                        lblChip.Text = "Quickleser bereit";
                        if (clsVariablen.informACR89QOT != null)
                            clsVariablen.informACR89QOT.StartReader();
                        break;
                    default:
                        break;
                }


                        clsVariablen.DonotShowBoniersystem = false;
                _MKD.KasseDaten.IsChipButtonBoniersystem = false;
                isChipButtonDisabledValueTooSmall = false;
                isChipPolling = false;
                isBonierungAktiv = false;
                isMBAktiv = false;
                isStornoAktiv = false;
                isUpDown = false;
                // Resetting vglDateTime restarts the idle time that tmTg_Tick measures, so each
                // finished refresh counts as activity.
                vglDateTime = System.DateTime.Now;
                clsVariablen.isButtonAktiv = false;
                // The hook is started only if it is not running, so this does not start it twice.
                if (!keyboardhook.IsStarted) keyboardhook.Start();

                if (_MKD.KasseDaten.SchlossAktiviert)
                {
                    clsVariablen.bNoPollingKey = false;
                }
            }
        }
        /// <summary>
        /// Shows the operator name. The price-level label is hidden for a null or empty aktPreis
        /// and shown as "Preisebene: " plus the level otherwise.
        /// </summary>
        public void RefreshBedienerName(string name, string aktPreis)
        {
            if (string.IsNullOrEmpty(aktPreis))
            {
                lblPreisEbene.Visible = false;
            }
            else
            {
                lblPreisEbene.Visible = true;
                lblPreisEbene.Text = "Preisebene: " + aktPreis;
            }
            lblBediener.Text = name;
        }
        /// <summary>
        /// Opens the price dialog in the mode selected by the true argument and keeps it in
        /// showDboxPreis. tmTg is stopped and is not restarted here.
        /// </summary>
        public void ShowArText()
        {
            try
            {
                tmTg.Enabled = false;
                showDboxPreis = new DboxPreis(_MKD, true);
                showDboxPreis.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Passes the current Daten2 text unchanged to the fax dialog, which is shown modally.
        /// </summary>
        public void ShowDboxFax()
        {
            try
            {
                tmTg.Enabled = false;
                dboxFax DBoxFax = new dboxFax(_MKD, _MKD.KasseDaten.Daten2);
                DBoxFax.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Opens the bill-splitting dialog centred over this form. tmTg stays off afterwards.
        /// </summary>
        public void ShowRechnungTeilen()
        {
            try
            {
                tmTg.Enabled = false;
                frmRechnungTeilen rechnungTeilen = new frmRechnungTeilen(_MKD);
                rechnungTeilen.StartPosition = FormStartPosition.CenterParent;
                rechnungTeilen.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Opens DboxMengeSplitten modally with _MKD after stopping tmTg.
        /// </summary>
        public void ShowDboxMengeSplitten()
        {
            try
            {
                tmTg.Enabled = false;
                DboxMengeSplitten dboxsplit = new DboxMengeSplitten(_MKD);
                dboxsplit.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Daten2 fields: 0 is the sign of the sum, 1 is the sum in hundredths, and 2 and 3 are an
        /// optional sign and table number in thousandths. For example, "-" and "1999" give -19.99,
        /// and "12000" puts "12" into the header of column 1. The sum is only stored here, and
        /// RefreshSutisch2 shows it.
        /// </summary>
        public void RefreshSutisch()
        {
            try
            {
                string[] sutResArr = clsHelpFunc.SplittStringData(_MKD.KasseDaten.Daten2);

                // Sutisch Vorzeichnen
                double dPreis = double.Parse(sutResArr[1]) / 100;
                if (sutResArr[0].Trim() == "-")
                {
                    dPreis *= -1;
                }
                if (sutResArr.Length > 2)
                {
                    // The cast to int cuts off the fraction toward zero, so 12.7 shows as 12.
                    double dTisch = double.Parse(sutResArr[3]) / 1000;
                    // Vorzeichen Tisch
                    if (sutResArr[2].Trim() == "-")
                    {
                        dTisch *= -1;
                    }
                    lstPositionen.Columns[1].Text = ((int)dTisch).ToString();
                }
                vglSutisch = clsHelpFunc.FormatDouble2(dPreis);
                this.isRefreshSutisch = true;
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Shows the sum stored by RefreshSutisch, or the zero text SetToNull2NachKomma when none
        /// is stored. It then clears the stored value, so a second call shows zero until
        /// RefreshSutisch runs again.
        /// </summary>
        public void RefreshSutisch2()
        {
            if (!string.IsNullOrEmpty(vglSutisch))
                lblSuTisch.Text = vglSutisch;
            else
                lblSuTisch.Text = clsVariablen.SetToNull2NachKomma;
            vglSutisch = string.Empty;
            
            if (this._MKD.KasseDaten.ChipPolling)
            {
                isChipButtonDisabledValueTooSmall = false;
            }
        }

        /// <summary>
        /// Opens the article display as a WPF window when isWpfForms is set, or as the WinForms
        /// DboxArDisp otherwise, with the keyboard hook stopped while the dialog is open. Only the
        /// WinForms path resets the quantity input afterwards. istornomode is always 0 here.
        /// </summary>
        public void ShowArDisp()
        {
            int istornomode = 0;

            
            try
            {
                if (clsVariablen.isWpfForms)
                {
                    keyboardhook.Stop();
                    KassePelrivexBoniersystem.WPFForms.frmArtikel showDboxArDisp = new KassePelrivexBoniersystem.WPFForms.frmArtikel(_MKD, this);
                    // EnableModelessKeyboardInterop lets the WPF window get keyboard input when it
                    // is opened from this Windows Forms application.
                    System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(showDboxArDisp);
                    showDboxArDisp.ShowDialog();
                    keyboardhook.Start();
                }
                else
                {
                    keyboardhook.Stop();
                    DboxArDisp showDboxArDisp = new DboxArDisp(_MKD, this, istornomode);
                    showDboxArDisp.ShowDialog();
                    ResetMengenEingabe();
                    keyboardhook.Start();
                }
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }

        }
        /// <summary>
        /// In edit mode, a click sends "SELECT" with the row number and ends there. Otherwise a
        /// non-zero number in txtEingabe books the clicked row with that quantity. Input that
        /// cannot be parsed, or zero, does nothing.
        /// </summary>
        private void lstPositionen_Click(object sender, EventArgs e)
        {
            try
            {
                if (lstPositionen.SelectedItems.Count > 0)
                {
                    // Änderung oder Selection einer Bonierung wieder verlassen
                    if (isAenderungWasAktiv)
                    {
                        // isEditSelected tells the next ShowDboxAenderung that a selection already
                        // caused a refresh, so it skips its own.
                        KassePelrivexFilePCOM.WriteKasseFile("SELECT", GetZeilenummer(), _MKD.WS);
                        isEditSelected = true;
                        return;
                    }

                    double menge = 0;
                    if (double.TryParse(txtEingabe.Text, out menge))
                    {
                        if (menge != 0)
                        {
                            string vorz = "+";
                            if (menge < 0)
                            {
                                // Bei Storno Menge in positiven Wert ändern
                                // so muss Menge auch bei Bonierung im Handy-Mode geändert werden
                                // allerdings muss bei Boniergröße einzel in die Kasse '-' übergeben weden
                                // Grund: wenn im Handy-Mode in eine andere Boniersorte gebucht wird, muss
                                // hier das alte Verhalten sein, dass Menge auf '+' gesetzt wird -> storno bleibt bestehen
                                menge *= -1;
                                vorz = "-";
                            }
                            // The till expects the quantity in thousandths as eight digits with
                            // the sign sent apart. For example, 2.5 becomes "00002500", and -2.5
                            // becomes "-" plus "00002500". It is rounded to whole thousandths, so
                            // 1.001 goes out as 1001 and 0.0004 as zero.
                            int imenge = Math.Abs((int)Math.Round(menge * 1000));
                            string data;

                            data = vorz + sDel +
                                  string.Format("{0:D8}", imenge) + sDel +
                                  GetZeilenummer();

                            // The message is sign, delimiter sDel, eight-digit quantity, delimiter
                            // and row number.
                            KassePelrivexFilePCOM.WriteKasseFile("ITEMBON", data, _MKD.WS);
                            // Setting isBonierungAktiv makes the next RefreshBonierungen reload
                            // the list, and it clears the flag again.
                            isBonierungAktiv = true;
                            ResetMengenEingabe();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show(ex.Message, "Bonierfenster");
            }
        }
        /// <summary>
        /// Remembers the index of the first selected row and its Tag as aktTiPos for later use.
        /// Nothing changes when no row is selected.
        /// </summary>
        private void lstPositionen_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lstPositionen.SelectedItems.Count > 0)
            {
                if (this.iPosIndex == -1)
                {
                    this.iPosIndex = lstPositionen.SelectedItems[0].Index;
                }

                this.iPosIndex = lstPositionen.SelectedItems[0].Index;
                this.aktTiPos = lstPositionen.SelectedItems[0].Tag.ToString();
                
            }
        }
        /// <summary>
        /// Repaints all rows to their normal colours and then highlights e.Item. Column 6 "J" or
        /// "B" picks the light grey shade. A red back colour on column 6 marks a row whose cells
        /// are coloured one by one, so that the red marker cell keeps its colour.
        /// </summary>
        private void lstPositionen_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Standardfarbe schwarzer Hintergrund der Liste wird banfalls wieder in die alte Farbe umgewandelt! 
            if (clsVariablen.changelstposcolor)
            {
                // In this colour scheme, both branches give every row white text on black and
                // e.Item dark grey, whatever column 6 holds.
                foreach (ListViewItem item in this.lstPositionen.Items)
                {
                    if (item.SubItems[6].Text == "J" || item.SubItems[6].Text == "B")
                    {
                        item.BackColor = System.Drawing.Color.Black;
                        item.ForeColor = System.Drawing.Color.White;
                    }
                    else
                    {
                        item.BackColor = System.Drawing.Color.Black;
                        item.ForeColor = System.Drawing.Color.White;
                    }
                }

                if (e.Item.SubItems[6].Text == "J" || e.Item.SubItems[6].Text == "B")
                {
                    e.Item.BackColor = System.Drawing.Color.DarkGray;
                    e.Item.ForeColor = System.Drawing.Color.White;
                }
                else
                {
                    e.Item.BackColor = System.Drawing.Color.DarkGray;
                    e.Item.ForeColor = System.Drawing.Color.White;

                }
            }
            else
            {
                foreach (ListViewItem item in this.lstPositionen.Items)
                {
                    if (item.SubItems[6].Text == "J" || item.SubItems[6].Text == "B")
                    {
                        // Cells 0 to 5 and 7 are coloured one by one, and cell 6 is skipped, so
                        // its red marker survives the reset.
                        if (item.SubItems[6].BackColor == System.Drawing.Color.Red)
                        {
                            item.SubItems[0].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[0].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[1].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[1].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[2].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[2].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[3].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[3].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[4].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[4].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[5].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[5].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[7].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.SubItems[7].ForeColor = System.Drawing.Color.Black;
                        }
                        else
                        {
                            item.BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                            item.ForeColor = System.Drawing.Color.Black;
                        }
                    }
                    else
                    {
                        if (item.SubItems[6].BackColor == System.Drawing.Color.Red)
                        {
                            item.SubItems[0].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[0].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[1].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[1].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[2].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[2].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[3].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[3].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[4].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[4].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[5].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[5].ForeColor = System.Drawing.Color.Black;
                            item.SubItems[7].BackColor = System.Drawing.Color.WhiteSmoke;
                            item.SubItems[7].ForeColor = System.Drawing.Color.Black;
                        }
                        else
                        {
                            item.BackColor = System.Drawing.Color.WhiteSmoke;
                            item.ForeColor = System.Drawing.Color.Black;
                        }

                    }
                }

                // The highlighted row gets red text. For a marked row, cell 6 is set back to red
                // with black text.
                if (e.Item.SubItems[6].Text == "J" || e.Item.SubItems[6].Text == "B")
                {
                    if (e.Item.SubItems[6].BackColor == System.Drawing.Color.Red)
                    {
                        e.Item.SubItems[0].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[0].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[1].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[1].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[2].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[2].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[3].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[3].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[4].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[4].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[5].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[5].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[7].BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.SubItems[7].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[6].BackColor = System.Drawing.Color.Red;
                        e.Item.SubItems[6].ForeColor = System.Drawing.Color.Black;

                    }
                    else
                    {
                        e.Item.BackColor = System.Drawing.Color.FromArgb(237, 235, 236);
                        e.Item.ForeColor = System.Drawing.Color.Red;
                    }
                }
                else
                {
                    if (e.Item.SubItems[6].BackColor == System.Drawing.Color.Red)
                    {
                        e.Item.SubItems[0].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[0].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[1].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[1].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[2].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[2].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[3].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[3].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[4].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[4].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[5].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[5].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[7].BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.SubItems[7].ForeColor = System.Drawing.Color.Red;
                        e.Item.SubItems[6].BackColor = System.Drawing.Color.Red;
                        e.Item.SubItems[6].ForeColor = System.Drawing.Color.Black;
                    }
                    else
                    {
                        e.Item.BackColor = System.Drawing.Color.WhiteSmoke;
                        e.Item.ForeColor = System.Drawing.Color.Red;
                    }
                }

            }

        }
        /// <summary>
        /// Selects the last row when nothing is selected, so a row is always current after a click
        /// on a non-empty list. Focus then goes to the active edit box in edit mode, or to
        /// txtEingabe with its whole text selected, so the next input replaces it.
        /// </summary>
        private void lstPositionen_MouseUp(object sender, MouseEventArgs e)
        {
            if (lstPositionen.Items.Count > 0)
            {
                if (lstPositionen.SelectedItems.Count == 0)
                {
                    lstPositionen.Items[lstPositionen.Items.Count - 1].Selected = true;
                }
            }
            if (isAenderungWasAktiv)
            {
                if (extBoxAend != null) extBoxAend.Focus();
            }
            else
            {
                txtEingabe.Focus();
                txtEingabe.SelectionStart = 0;
                txtEingabe.Select(0, txtEingabe.Text.Length);

            }
        }
        /// <summary>
        /// Each activation enables the click buffer timer, sets the chip polling mode again,
        /// focuses the input and registers this form as ActualForm. Errors are only logged, and the
        /// hook is started outside the try so it runs again even after a failure.
        /// </summary>
        private void DboxBonieren_Activated(object sender, EventArgs e)
        {
            try
            {
                tmClickBuffer.Enabled = true;
                SetPollingModeChipLeser();
                txtEingabe.Focus();

                _MKD.KasseDaten.ActualForm = this;
            }
            catch (Exception ex)
            {
                clsLogException cLogEx = new clsLogException(ex, clsVariablen.Workstation);
            }
            keyboardhook.Start();
        }
        /// <summary>
        /// isWindowShown and tmTg are cleared so no idle close happens after the form is closed.
        /// </summary>
        private void DboxBonieren_FormClosed(object sender, FormClosedEventArgs e)
        {
            isWindowShown = false;
            tmTg.Enabled = false;
            // The reader handlers wired in Shown are detached, so a closed form gets no card events.
            if (clsVariablen.informACR89QOT != null)
            {
                clsVariablen.informACR89QOT.InformACRCardAvailableEvent -= informACR89QOT_InformACRCardAvailableEvent;
                clsVariablen.informACR89QOT.InformACRNoCardEvent -= informACR89QOT_InformACRNoCardEvent;
                clsVariablen.informACR89QOT.InformACRCardError -= informACR89QOT_InformACRCardError;
                clsVariablen.informACR89QOT.InformACRNTransactionResult -= informACR89QOT_InformACRNTransactionResult;
            }
        }
        /// <summary>
        /// Closes the form once it has been idle longer than a limit in minutes, measured from
        /// vglDateTime. Tischnachxminutenverlassen leaves the table. The manual-login limit applies
        /// instead when the lock is off or deactivated and either the table limit is 0 or the
        /// manual limit is smaller.
        /// </summary>
        private void tmTg_Tick(object sender, EventArgs e)
        {
            TimeSpan ts = DateTime.Now - vglDateTime;
            bool ismanbon = false;
            int vgltg = _MKD.KasseDaten.Tischnachxminutenverlassen;
            // Example: with a table limit of 5 and a manual limit of 3, the limit is 3 and the
            // logout button is used. If both are 0, vgltg stays 0 and the first tick already
            // closes the form.
            if (_MKD.KasseDaten.Tischnachxminutenverlassen == 0
                && _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0
                && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated))
            {
                vgltg = _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen;
                ismanbon = true;
            }
            else
            {
                if (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen > 0
                    && (!_MKD.KasseDaten.SchlossAktiviert || clsVariablen.SchlossDeactivated)
                    && _MKD.KasseDaten.Tischnachxminutenverlassen > 0)
                {
                    if (_MKD.KasseDaten.Manuellanmeldennachxminutenverlassen < _MKD.KasseDaten.Tischnachxminutenverlassen)
                    {
                        vgltg = _MKD.KasseDaten.Manuellanmeldennachxminutenverlassen;
                        ismanbon = true;
                    }
                }
            }
            if (ts.TotalMinutes >= vgltg)
            {
                Button tsbut = this.btnTi;
                if (ismanbon) tsbut = this.btnAbmelden;
                // The till gets the text number of the chosen button, as if that button had been
                // pressed. isClosingOK is set before Close so the close counts as intended.
                KassePelrivexFilePCOM.WriteKasseFile("PBTXTNR" + GetTextNrButton(tsbut), _MKD.WS);
                tmTg.Enabled = false;
                this.isClosingOK = true;
                Close();
            }
        }
        /// <summary>
        /// Asks the till to split the position being edited. The button is enabled only when flag 4
        /// of the edit data allows it.
        /// </summary>
        private void btnEditSplitten_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("SPLITTEN", _MKD.WS);

        }
        /// <summary>
        /// Sends "LOERETR" to the till. The button is enabled only when flag 7 of the edit data
        /// allows it.
        /// </summary>
        private void btnEditRetrLoeschen_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("LOERETR", _MKD.WS);
        }
        /// <summary>
        /// Sends the cancel "C", closes the form and then turns the lock timer back on, which
        /// ShowDboxAenderung had turned off.
        /// </summary>
        private void btnEditAbbrechen_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
            this.isClosingOK = true;
            Close();
            if (_MKD.KasseDaten.SchlossAktiviert)
            {
                // -- Scholsstimer wieder aktivieren nachdem Tisch geschlossen
                _MKD.KasseDaten.TmSchlossTimer.Enabled = true;
            }
        }
        /// <summary>
        /// The box that raised Enter becomes the target of the on-screen keyboard in
        /// btnSpace_Click.
        /// </summary>
        private void txtRetr_Enter(object sender, EventArgs e)
        {
            extBoxAend = (TextBox)sender;
        }
        /// <summary>
        /// Handles the on-screen keyboard for the edit box extBoxAend. A "clear" tag, in any case,
        /// resets the box by its own Tag: "A" and "D" to empty, "B" to the three-decimal zero text
        /// and "C" to the two-decimal one. The other keys are typed with SendKeys, which is why the
        /// box is focused first.
        /// </summary>
        private void btnSpace_Click(object sender, EventArgs e)
        {
            Button but = (Button)sender;
            if (but.Tag != null)
            {
                if (but.Tag.ToString().ToLower() == "clear")
                {
                    extBoxAend.Focus();

                    if (extBoxAend.Tag.ToString() == "A")
                    {
                        extBoxAend.Text = string.Empty;
                    }
                    if (extBoxAend.Tag.ToString() == "B")
                    {
                        extBoxAend.Text = clsVariablen.SetToNull3NachKomma;
                    }
                    if (extBoxAend.Tag.ToString() == "C")
                    {
                        extBoxAend.Text = clsVariablen.SetToNull2NachKomma;
                    }
                    if (extBoxAend.Tag.ToString() == "D")
                    {
                        extBoxAend.Text = string.Empty;
                    }

                    extBoxAend.SelectionStart = 0;
                    extBoxAend.Select(0, extBoxAend.Text.Length);
                    return;
                }
            }

            extBoxAend.Focus();
            if (but.Tag != null)
            {
                // "space" and "back" are compared case-sensitively, unlike "clear".
                if (but.Tag.ToString() == "space")
                {
                    SendKeys.Send(" ");
                    return;
                }

                if (but.Tag.ToString() == "back")
                {
                    SendKeys.Send("{BACKSPACE}");
                    return;
                }
            }

            // umschalt selects upper or lower case for the caption. SendKeys treats characters
            // such as +, ^, %, ~ and braces as its own syntax, so such captions are not typed as
            // plain text.
            if (umschalt)
            {
                SendKeys.Send(but.Text.ToUpper());
            }
            else
            {
                SendKeys.Send(but.Text.ToLower());
            }
        }
    }
}
