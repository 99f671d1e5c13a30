/*
 * Restores a saved report filter from the zenlaviofilter table into the form's controls, and
 * resets the same controls to their defaults. FilterLaden reads one row by id through the
 * form-wide cmd, _dr and sSQL fields. It copies each column by ordinal position into text boxes,
 * check boxes, radio groups, check lists and the Karten grid. It then replays the dropdown
 * ClosedUp handlers and the grouping setup so dependent captions and group criteria match the
 * loaded values. Standardeinstellungen_laden clears the controls, reloads program parameters and
 * selection lists, sets captions and tooltips for the bSB_Modus setting, applies fixed defaults
 * and replays the same handlers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Stimulsoft.Report.Export;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Pervasive.Data.SqlClient;
using Infragistics.Win;

namespace ZENLAVIO
{
    public partial class formZENLAVIO : Form
    {

        //Filter laden
        //----------------------------------------------------------------------------------
        private Boolean FilterLaden(int FilterID)
        {
            // Returns true only when a row with the given id was found and all read columns were
            // copied into the form. A missing row, a Pervasive error or any other exception yields
            // false. The command, reader and SQL text live in form-wide fields and are reused
            // here.
            try
            {
                // Columns are read back by ordinal, not by name, so the order of this list is the
                // contract. For example, filtername is ordinal 1, karte 16, ik 21, auswahl2art 28,
                // motive 81 and gruppierung 86. Inserting or reordering a column shifts every
                // later Get call.
                sSQL = "SELECT filterid, filtername, zeitvon, zeitbis, zeitanfangendedatum, wochentag, bediener, commis, bedinkluebung, artikel, artikelkz, wg, ean, tisch, tischgruppe, ";
                sSQL = sSQL + "bonrgnr, karte, arbeitsstation, betrieb, lagervon, lagerauf, ik, preis, preisebene, kartei, zimmer, gastnr, stundenintervall, auswahl2art, auswahl2lager, ";
                sSQL = sSQL + "auswahl2rglsmitrgpos, auswahl2rglsmitnamen, auswahl2rgposnormal, auswahl2rgposli, auswahl2rgpossr, ";
                sSQL = sSQL + "auswahl2bmfpfad, zahlungsarten, chipgruppe, chipbenutzer, chippersonalnr, chipseriennr, chippreiskat, chipbenutzerkat, ";
                sSQL = sSQL + "chipkostenstelle, chipnuraufwertungen, chipnurabbuchungen, chipnurgeloeschte, chipnurnichtabbuchen, chipnurabbuchen, chipausgabechip, chipausgabeartikel, ";
                sSQL = sSQL + "auswahl3kassenbon, auswahl3nurkredit, auswahl3debit, auswahl3nurschankbed, ";
                sSQL = sSQL + "auswahl4bs, auswahl4pe, auswahl4ev, auswahl4ku, auswahl4ai, auswahl4vw, auswahl4br, auswahl4sc, auswahl4fa, auswahl4umsneutr, auswahl4nurumsneutr, auswahl4nurpauschal, ";
                sSQL = sSQL + "auswahl5art, auswahl5kompartsort, auswahl5kompartwe, auswahl5kompartek, auswahl5kompartmgtab, ";
                sSQL = sSQL + "auswahl5kompwgwe, auswahl5kompwgek, auswahl5grafbeil, auswahl5diagramm, ausgabebildschirm, ";
                sSQL = sSQL + "chipgr_andere_za, wg_haupt, auswahl5kompwggrupp, auswahl5kompartbeil, ";
                sSQL = sSQL + "motive, auswahl2stornogrund, auswahl5kompartalle, chipartikelgesamt, plzgrupp_nursummen, gruppierung, rksv_belege ";
                sSQL = sSQL + "FROM zenlaviofilter ";
                sSQL = sSQL + "WHERE filterid = " + FilterID.ToString();


                // Parameters are cleared so none left on the shared command by an earlier query
                // are sent with this text.
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();

                // Read moves to the first row and HasRows then decides whether anything matched.
                // With an unknown id the reader is closed below and the method falls through to
                // return false.
                _dr.Read();
                if (_dr.HasRows == true)
                {
                    // A column whose stored type does not fit its typed Get call throws. The
                    // general catch then reports it and returns false, and controls already set up
                    // to that column keep their new values.
                    tbTitel.Text = _dr.GetString(1);
                    udtZeitVon.DateTime = _dr.GetDateTime(2);
                    udtZeitBis.DateTime = _dr.GetDateTime(3);
                    ucbUhrzeitAnfangEndeDatum.Checked = _dr.GetBoolean(4);
                    uceWochentag.SelectedIndex = _dr.GetInt32(5);
                    tbBediener.Text = _dr.GetString(6);
                    tbCommis.Text = _dr.GetString(7);
                    ucbUebung.Checked = _dr.GetBoolean(8);
                    tbArtikel.Text = _dr.GetString(9);
                    tbArtikelKZ.Text = _dr.GetString(10);
                    tbWG.Text = _dr.GetString(11);
                    tbEAN.Text = _dr.GetString(12);
                    tbTisch.Text = _dr.GetString(13);
                    tbTischgruppen.Text = _dr.GetString(14);
                    tbBonRgNr.Text = _dr.GetString(15);

                    //kassen_parameter-Liste - ohne gespeicherte Auswahl alle Karten selektieren, sonst nur die gespeicherten
                    if (string.IsNullOrEmpty(_dr.GetString(16)) == true)
                        ultraGridKarten_AlleChecken_Unchecken(true);
                    else
                    {
                        // The stored value is a CRLF-separated list. Each line holds a top-level
                        // key in its first four characters, with trailing blanks trimmed, and the
                        // child key from the fifth character on. Example: the line "AB  X1"
                        // matches a top row whose cell 0 is "AB" and a parameter row whose cell 3
                        // is "X1". All rows are unchecked first so only listed entries end up
                        // checked.
                        ultraGridKarten_AlleChecken_Unchecken(false);
                        foreach (string s in _dr.GetString(16).Split(new string[] { "\r\n" }, StringSplitOptions.None))
                        {
                            foreach (UltraGridRow ugr in ultraGridKarten.Rows)
                            {
                                // The loop over top rows has no break, so a line is tested against
                                // every top row.
                                if (ugr.Cells[0].Value.ToString() == s.Substring(0, 4).TrimEnd(' '))
                                {
                                    foreach (UltraGridRow ugrMandanten in ugr.ChildBands[0].Rows)
                                    {
                                        // Two tree shapes are handled. A middle row with its own
                                        // children is searched one level deeper; otherwise the
                                        // middle row itself is the parameter row and is compared
                                        // by cell 3.
                                        if (ugrMandanten.HasChild() == true)
                                        {
                                            foreach (UltraGridRow ugr_k_parameter in ugrMandanten.ChildBands[0].Rows)
                                            {
                                                if (ugr_k_parameter.Cells[3].Value.ToString() == s.Substring(4))
                                                {
                                                    ugr_k_parameter.Cells[0].SetValue(true, false);
                                                    // This break leaves only the innermost loop, so the
                                                    // search goes on with the next middle row, and each
                                                    // middle row can have one match ticked.
                                                    break;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            if (ugrMandanten.Cells[3].Value.ToString() == s.Substring(4))
                                            {
                                                ugrMandanten.Cells[0].SetValue(true, false);
                                                // Here the break leaves the loop over middle rows,
                                                // so in a flat set only the first match under this
                                                // top row is ticked.
                                                break;
                                            }
                                        }
                                    }

                                }

                            }
                        }
                    }

                    tbKasse.Text = _dr.GetString(17);
                    tbBetrieb.Text = _dr.GetString(18);
                    uceLagerVon.Value = _dr.GetValue(19);
                    // If the editor has no value after the assignment, the first list entry is
                    // selected so the field is never blank.
                    if (uceLagerVon.Value == null) uceLagerVon.SelectedIndex = 0;
                    uceLagerAuf.Value = _dr.GetValue(20);
                    if (uceLagerAuf.Value == null) uceLagerAuf.SelectedIndex = 0;

                    //ulvIK
                    ulvIK.Items.SetCheckState(CheckState.Unchecked);
                    // Unlike Lager, ZA and Motive below, an empty IK string does not mean all.
                    // Split then yields one empty entry, its lookup fails, and every internal
                    // account stays unchecked. Any key whose lookup throws, such as one no longer
                    // in the list, is skipped by the empty catch.
                    foreach (string s in _dr.GetString(21).Split(new string[] { "\r\n" }, StringSplitOptions.None))
                    {
                        try
                        { ulvIK.Items[s].CheckState = CheckState.Checked; }
                        catch { }
                    }

                    tbPreis.Text = _dr.GetString(22);
                    tbPreisebene.Text = _dr.GetString(23);
                    tbKartei.Text = _dr.GetString(24);
                    tbZimmer.Text = _dr.GetString(25);
                    tbGastnummer.Text = _dr.GetString(26);

                    //2
                    if (string.IsNullOrEmpty(_dr.GetString(27)) == true)
                    {
                        // An empty interval string switches the hour interval off; any non-empty
                        // value switches it on and is shown as stored.
                        ucbStundenintervall.Checked = false;
                        xtbStunden.Text = string.Empty;
                    }
                    else
                    {
                        ucbStundenintervall.Checked = true;
                        xtbStunden.Text = _dr.GetString(27);
                    }

                    // Codes 0 to 14 pick one radio button of selection 2; any other code leaves
                    // the current choice unchanged.
                    switch (_dr.GetInt32(28))
                    {
                        case 0:
                            rb2AlleBons.Checked = true;
                            break;
                        case 1:
                            rb2Minusbons.Checked = true;
                            break;
                        case 2:
                            rb2Stornos.Checked = true;
                            break;
                        case 3:
                            rb2Preisaenderungen.Checked = true;
                            break;
                        case 4:
                            rb2Zimmer.Checked = true;
                            break;
                        case 5:
                            rb2Sammeltisch.Checked = true;
                            break;
                        case 6:
                            rb2Lager.Checked = true;
                            break;
                        case 7:
                            // Code 7 is the Abverkauf option, which Standardeinstellungen_laden
                            // hides when bKorrMoeglich is true. In that case a saved 7 checks
                            // rb2AlleBons instead of a hidden button. bKorrMoeglich is assigned in
                            // Standardeinstellungen_laden, so that must have run first for this
                            // branch to use the current flag.
                            if (true == bKorrMoeglich)
                                rb2AlleBons.Checked = true;
                            else
                                rb2Abverkauf.Checked = true;
                            break;
                        case 8:
                            rb2Rg.Checked = true;
                            break;
                        case 9:
                            rb2RgPos.Checked = true;
                            break;
                        case 10:
                            rb2Chipdetails.Checked = true;
                            break;
                        case 11:
                            rb2Chipgruppen.Checked = true;
                            break;
                        case 12:
                            rb2BMF.Checked = true;
                            break;
                        case 13:
                            rb2CC_Kiew.Checked = true;
                            break;
                        case 14:
                            rb2Gaeste.Checked = true;
                            break;
                    }

                    //ulvLager

                    if (string.IsNullOrEmpty(_dr.GetString(29)) == true)
                        ulvLager.Items.SetCheckState(CheckState.Checked);
                    else
                    {
                        // For stores, zahlungsarten and motive, an empty string means every entry
                        // is checked. Otherwise all entries are cleared and only the listed keys
                        // are checked, and keys whose lookup throws are skipped.
                        ulvLager.Items.SetCheckState(CheckState.Unchecked);
                        foreach (string s in _dr.GetString(29).Split(new string[] { "\r\n" }, StringSplitOptions.None))
                        {
                            try
                            { ulvLager.Items[s].CheckState = CheckState.Checked; }
                            catch { }
                        }
                    }


                    ucb2Rg_Positionen.Checked = _dr.GetBoolean(30);
                    ucb2Rg_Namen.Checked = _dr.GetBoolean(31);
                    // The three invoice kind items are addressed by positions 0, 1 and 2, matching
                    // columns 32, 33 and 34 in that order.
                    ulvRgArten.Items[0].CheckState = _dr.GetBoolean(32) == true ? CheckState.Checked : CheckState.Unchecked;
                    ulvRgArten.Items[1].CheckState = _dr.GetBoolean(33) == true ? CheckState.Checked : CheckState.Unchecked;
                    ulvRgArten.Items[2].CheckState = _dr.GetBoolean(34) == true ? CheckState.Checked : CheckState.Unchecked;
                    // The stored folder becomes the dialog's starting path and is shown in the
                    // label.
                    folderBrowserDialog1.SelectedPath = _dr.GetString(35);
                    lblBMF_Journal.Text = folderBrowserDialog1.SelectedPath;

                    //ulvZA
                    if (string.IsNullOrEmpty(_dr.GetString(36)) == true)
                        ulvZA.Items.SetCheckState(CheckState.Checked);
                    else
                    {
                        ulvZA.Items.SetCheckState(CheckState.Unchecked);
                        foreach (string s in _dr.GetString(36).Split(new string[] { "\r\n" }, StringSplitOptions.None))
                        {
                            try
                            { ulvZA.Items[s].CheckState = CheckState.Checked; }
                            catch { }
                        }
                    }

                    // Chip fields 37 to 43 are free text and 44 to 50 are flags. No combination
                    // check is made here, so the flags load exactly as stored.
                    tbChipGruppe.Text = _dr.GetString(37);
                    tbChipBenutzerNr.Text = _dr.GetString(38);
                    tbChipPersonalNr.Text = _dr.GetString(39);
                    tbChipSerienNr.Text = _dr.GetString(40);
                    tbChipPreisKat.Text = _dr.GetString(41);
                    tbChipBenutzerKat.Text = _dr.GetString(42);
                    tbChipKostenstelle.Text = _dr.GetString(43);
                    ucbChipNurAufwertungen.Checked = _dr.GetBoolean(44);
                    ucbChipNurAbbuchungen.Checked = _dr.GetBoolean(45);
                    ucbChipNurGeloeschte.Checked = _dr.GetBoolean(46);
                    ucbChipNurNichtAbbuchen.Checked = _dr.GetBoolean(47);
                    ucbChipNurAbbuchen.Checked = _dr.GetBoolean(48);
                    ucbChipAusgabeChip.Checked = _dr.GetBoolean(49);
                    ucbChipAusgabeArtikel.Checked = _dr.GetBoolean(50);

                    // Columns 51 to 66 map one-to-one onto the selection 3 and 4 check boxes in
                    // SELECT order. ucb4VW is read before ucb4BR because auswahl4vw comes before
                    // auswahl4br in the column list.
                    ucb3Kassenbon.Checked = _dr.GetBoolean(51);
                    ucb3Kredit.Checked = _dr.GetBoolean(52);
                    ucb3Debit.Checked = _dr.GetBoolean(53);
                    ucb3Schankbediener.Checked = _dr.GetBoolean(54);
                    ucb4BS.Checked = _dr.GetBoolean(55);
                    ucb4PE.Checked = _dr.GetBoolean(56);
                    ucb4EV.Checked = _dr.GetBoolean(57);
                    ucb4KU.Checked = _dr.GetBoolean(58);
                    ucb4AI.Checked = _dr.GetBoolean(59);
                    ucb4VW.Checked = _dr.GetBoolean(60);
                    ucb4BR.Checked = _dr.GetBoolean(61);
                    ucb4SC.Checked = _dr.GetBoolean(62);
                    ucb4FA.Checked = _dr.GetBoolean(63);
                    ucb4UmsNeutral.Checked = _dr.GetBoolean(64);
                    ucb4NurUmsNeutral.Checked = _dr.GetBoolean(65);
                    ucb4NurPauschal.Checked = _dr.GetBoolean(66);

                    // Values 0 to 3 choose the output layout. Any other value checks none of these
                    // radios, so whichever was checked before stays checked.
                    if (_dr.GetInt32(67) == 0) rb5chron.Checked = true;
                    if (_dr.GetInt32(67) == 1) rb5kompArtikel.Checked = true;
                    if (_dr.GetInt32(67) == 2) rb5kompWG.Checked = true;
                    if (_dr.GetInt32(67) == 3) rb5NurSummen.Checked = true;
                    // The sort code combines column and direction: the units digit picks number
                    // (0), quantity (1) or gross (2), and adding 10 means descending. Example: 11
                    // checks rbKompArtSortMenge and sets the button to Absteigend. An unlisted
                    // code such as 3 changes neither.
                    switch (_dr.GetInt32(68))
                    {
                        case 0:
                            rbKompArtSortNr.Checked = true;
                            btnKompArtSort.Text = "Aufsteigend";
                            break;
                        case 10:
                            rbKompArtSortNr.Checked = true;
                            btnKompArtSort.Text = "Absteigend";
                            break;
                        case 1:
                            rbKompArtSortMenge.Checked = true;
                            btnKompArtSort.Text = "Aufsteigend";
                            break;
                        case 11:
                            rbKompArtSortMenge.Checked = true;
                            btnKompArtSort.Text = "Absteigend";
                            break;
                        case 2:
                            rbKompArtSortBrutto.Checked = true;
                            btnKompArtSort.Text = "Aufsteigend";
                            break;
                        case 12:
                            rbKompArtSortBrutto.Checked = true;
                            btnKompArtSort.Text = "Absteigend";
                            break;

                    }

                    ucbKompArtWE.Checked = _dr.GetBoolean(69);
                    ucbKompArtEK.Checked = _dr.GetBoolean(70);
                    ucbKompArtMengentabelle.Checked = _dr.GetBoolean(71);

                    ucbKompWG_NurSummen_WE.Checked = _dr.GetBoolean(72);
                    ucbKompWG_NurSummen_EK.Checked = _dr.GetBoolean(73);

                    ucb5GrafBeil.Checked = _dr.GetBoolean(74);
                    ucb5Diagramm.Checked = _dr.GetBoolean(75);
                    // The output target is a two-way choice: true selects the screen radio, false
                    // the printer radio.
                    if (_dr.GetBoolean(76) == true) rbAusgabeBildschirm.Checked = true; else rbAusgabeDrucker.Checked = true;
                    ucbChipAndere_ZA_beruecksichtigen.Checked = _dr.GetBoolean(77);
                    tbWgHaupt.Text = _dr.GetString(78);
                    ucb5kompWGgrupp.Checked = _dr.GetBoolean(79);
                    ucbKompArtZugeordneteArtikel.Checked = _dr.GetBoolean(80);

                    //ulvMotive
                    if (string.IsNullOrEmpty(_dr.GetString(81)) == true)
                        ulvMotive.Items.SetCheckState(CheckState.Checked);
                    else
                    {
                        ulvMotive.Items.SetCheckState(CheckState.Unchecked);
                        foreach (string s in _dr.GetString(81).Split(new string[] { Environment.NewLine }, StringSplitOptions.None))
                        {
                            try
                            { ulvMotive.Items[s].CheckState = CheckState.Checked; }
                            catch
                            { }
                        }
                    }

                    ucb2Stornogrund.Checked = _dr.GetBoolean(82);
                    ucbKompArtAlleArtikel.Checked = _dr.GetBoolean(83);
                    ucbChipAusgabeArtikelGesamt.Checked = _dr.GetBoolean(84);
                    ucb2PLZ_gruppSummen.Checked = _dr.GetBoolean(85);
                    // The ClosedUp handlers are called as if each dropdown had just been closed,
                    // so whatever they derive from the lists and boxes is recomputed. They run
                    // only after every list state above has been set.
                    uDropDownBtnKarten_ClosedUp(uDropDownBtnKarten, new EventArgs());
                    uDropDownBtnIK_ClosedUp(uDropDownBtnIK, new EventArgs());
                    uDropDownBtnLager_ClosedUp(uDropDownBtnLager, new EventArgs());
                    uDropDownBtnMotive_ClosedUp(uDropDownBtnLager, new EventArgs());
                    uDropDownBtnRgArten_ClosedUp(uDropDownBtnRgArten, new EventArgs());
                    uDropDownBtnZA_ClosedUp(uDropDownBtnZA, new EventArgs());
                    uDropDownBtnChip_ClosedUp(uDropDownBtnChip, new EventArgs());
                    uDropDownBtn5kompArt_ClosedUp(uDropDownBtn5kompArt, new EventArgs());
                    uDropDownBtn5kompWG_NurSummen_ClosedUp(uDropDownBtn5kompWG_NurSummen, new EventArgs());
                    // Grouping is reset before SetGroupCriteria receives the stored criteria, one
                    // per line. The button colour and tooltip are refreshed afterwards to reflect
                    // them.
                    ResetGruppierung();
                    frmGroup.SetGroupCriteria(_dr.GetString(86).Split(new string[] { Environment.NewLine }, StringSplitOptions.None).ToList<string>());
                    GruppierungButtonColorTooltip();
                    // The reader is closed on both success paths. If an exception occurs after
                    // ExecuteReader, the finally block closes it.
                    _dr.Close();
                    return true;
                }

                // Reached only when no row matched the id.
                _dr.Close();
            }
            catch (PsqlException pe)
            {
                // After a Pervasive error the message is shown and control falls through to the
                // final return false.
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.zenlaviofilter, pe, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                // Any other exception is reported against the same table and also ends in false.
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.zenlaviofilter, ex, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                // The IsClosed check skips a second close when a return path already closed the
                // reader. It still closes the reader when an exception left it open.
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
            return false;
        }

        //Standardeinstellungen laden

        private void standardeinstellungenLadenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The menu entry only delegates, so the same reset is reachable from code without a
            // click.
            Standardeinstellungen_laden();
        }

        /// <summary>
        /// Order matters here. Combo lists are cleared before the parameters are read and
        /// Auswahllisten_fuellen runs. The parameters, including bSB_Modus, bKorrMoeglich and the
        /// module flags, are loaded before captions, tooltips and visibility read them. The
        /// ClosedUp handlers run only after all defaults are in place.
        /// </summary>
        private void Standardeinstellungen_laden()
        {
            //TextBoxen werden gelöscht; Combobox-Listen werden geleert; Checkboxen werden auf Defaultwert zurückgesetzt

            //alle TextBoxen leeren                    
            foreach (Control c in Controls)
                if (c is Infragistics.Win.Misc.UltraGroupBox)
                    foreach (Control cGroup in c.Controls)
                        if (cGroup is TextBox || cGroup is XTextBox.XTextBox)
                            (cGroup as TextBox).Text = string.Empty;

            //Comboboxen leeren
            uceBediener.Items.Clear();
            // These combo lists are emptied before the parameters are read and
            // Auswahllisten_fuellen runs further down.
            uceBetriebe.Items.Clear();
            uceLagerVon.Items.Clear();
            uceLagerAuf.Items.Clear();
            uceWG.Items.Clear();
            uceWgHaupt.Items.Clear();

            uceChipGruppen.Items.Clear();

            //Einstellungen des Listenprotokoll-Programms laden
            List<object> lProt = help.ProtokollParameter;
            // ProtokollParameter is read by position. Entry 0 is sFaName; 1 to 3 are
            // bModulLagerBasis, bModulCC_Kiew and bKorrMoeglich; 4 and 5 are iMengeNachkomma and
            // iBetragNachkomma; 6 goes to Refresh_Kassendatum; 7 and 8 are iAuswFrueherNurChefTage
            // and its exceptions; 9 is bAusgabe_A4; 10 is bSB_Modus. The direct casts throw if an
            // entry has another type, while entry 7 goes through Convert.
            sFaName = lProt[0].ToString();
            if (sFaName == "Musterfirma Beispielhandel") sTextLautStammdaten1und2 = help.TextLautStammdaten1und2; else sTextLautStammdaten1und2 = string.Empty;
            bModulLagerBasis = (Boolean)lProt[1];
            bModulCC_Kiew = (Boolean)lProt[2];
            bKorrMoeglich = (Boolean)lProt[3];
            iMengeNachkomma = (int)lProt[4];
            iBetragNachkomma = (int)lProt[5];
            Refresh_Kassendatum((DateTime)lProt[6], false);
            iAuswFrueherNurChefTage = Convert.ToInt32(lProt[7]);
            sAuswFrueherNurChefAusnahmen = lProt[8].ToString();
            bAusgabe_A4 = (Boolean)lProt[9];
            bSB_Modus = (Boolean)lProt[10];
            // bSB_Modus switches wording. When it is off, captions say Beilagen, Tisch and Gast;
            // when it is on, they say Extras, Konto and Kunden. These assignments come after the
            // parameter load because they read the flag.
            ucb5GrafBeil.Text = "Graf. " + (bSB_Modus == false ? "Beilagen" : "Extras") + " anzeigen";
            ucbKompArtZugeordneteArtikel.Text = "Zugeordnete Artikel (" + (bSB_Modus == false ? "Beilagen" : "Extras") + ", Mix+Match...) mit anzeigen";

            //Auswahllisten werden mit Hilfe der SELECTED ... FROM-Anweisungen gelesen und an die entsprechenden Stellen geschrieben
            Auswahllisten_fuellen();

            ulblTisch.Text = bSB_Modus == false ? "Tisch" : "Konto";
            ulblTischGruppen.Text = bSB_Modus == false ? "Tischgruppen" : "Kontogruppen";
            uDropDownBtnKartei.Text = bSB_Modus == false ? "Kartei Sammeltisch" : "Kartei Sammelkonto";
            uDropDownBtnTischGr.Text = bSB_Modus == false ? "Tischgruppen" : "Kontogruppen";
            ulblGastNr.Text = bSB_Modus == false ? "Gast-Nr" : "Kunden-Nr";
            rb2Sammeltisch.Text = bSB_Modus == false ? "Umbuch. Sammeltisch" : "Umbuch. Sammelkonto";
            rb2Gaeste.Text = bSB_Modus == false ? "Anzahl Gäste" : "Anzahl Kunden";

          
             // Tooltips are rebuilt on every reset so their text follows the current bSB_Modus.
             // The ZA tooltip takes its title from the button text as it is at this moment, before
             // the button is reset to "Zahlungsarten: Alle" further down.
             toolTipInfoMinusbons = new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info: Minusbons kommen nicht nur durch Minusbonierungen oder Stornos zustande, " + "\n" + "sondern auch durch " + (bSB_Modus == false ? "Tischumbuchungen" : "Kontoumbuchungen") + ", Bedienerübergaben, Umbuchungen auf " + (bSB_Modus == false ? "Sammeltisch" : "Sammelkonto") +", etc., " + "\n" + "wobei in den letztgenannten Fällen keine Bonnummer vergeben wird. " + "\n" + "Um nur Minusbonierungen und Stornierungen bereits verbuchter Artikel anzuzeigen, wählen Sie 'Stornos'.", ToolTipImage.Info, "Minusbons", DefaultableBoolean.True);
            ultraToolTipManager1.SetUltraToolTip(rb2Minusbons, toolTipInfoMinusbons);

            // Invoice kinds default to only the first item checked, which matches a filter whose
            // columns 32 to 34 are true, false, false.
            ulvRgArten.Items.SetCheckState(CheckState.Unchecked);
            ulvRgArten.Items[0].CheckState = CheckState.Checked;

            toolTipInfoZA = new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info: Es werden alle Rechnungen/Rg-Positionen angezeigt, bei denen die angegebe(n) Zahlungsart(en) ENTHALTEN ist (sind). " + "\n" + "Es werden deshalb möglicherweise auch andere Zahlungsarten angezeigt.", ToolTipImage.Info, uDropDownBtnZA.Text, DefaultableBoolean.True);
            ultraToolTipManager1.SetUltraToolTip(uDropDownBtnZA, toolTipInfoZA);

            toolTipAnzGaeste = new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info: " + (bSB_Modus == false ? "Sondertische" : "Sonderkonten") + " (990-996, 998, 999), sowie umsatzneutrale Artikel werden nicht berücksichtigt.", ToolTipImage.Info, "Anzahl Gäste", DefaultableBoolean.True);
            ultraToolTipManager1.SetUltraToolTip(rb2Gaeste, toolTipAnzGaeste);

            //Defaultwerte setzen
            ucbOffline.Checked = false;
            ucbUhrzeitAnfangEndeDatum.Checked = false;
            uceWochentag.SelectedIndex = 0;
            tbBediener.Text = string.Empty;
            tbCommis.Text = string.Empty;
            ucbUebung.Checked = false;

            //Artikel
            tbArtikel.Text = string.Empty;
            tbArtikelKZ.Text = string.Empty;
            tbWgHaupt.Text = string.Empty;
            tbWG.Text = string.Empty;
            tbEAN.Text = string.Empty;

            //Tisch/Kartei/etc.
            tbTisch.Text = string.Empty;
            tbTischgruppen.Text = string.Empty;
            tbBonRgNr.Text = string.Empty;

            // Assigning true to a box that is already on would not change it, so in that case the
            // grid rows are checked directly.
            if (ucbKarten.Checked == true) ultraGridKarten_AlleChecken_Unchecken(true); else ucbKarten.Checked = true;
            tbKasse.Text = string.Empty;
            tbBetrieb.Text = string.Empty;
            uDropDownBtnIK.Text = "Interne Konten: Keine";
            tbPreis.Text = string.Empty;
            tbPreisebene.Text = string.Empty;
            tbKartei.Text = string.Empty;
            uDropDownBtnMotive.Text = "Motive: Alle";
            tbZimmer.Text = string.Empty;
            tbGastnummer.Text = string.Empty;
            xtbStunden.Text = string.Empty;
            ucbStundenintervall.Checked = false;

            //Auswahl 2
            rb2AlleBons.Checked = true;
            ucb2Stornogrund.Checked = false;
            ucb2Rg_Positionen.Checked = false;
            ucb2Rg_Namen.Checked = false;

            // The Lager and CC_Kiew options are shown only when the matching module flag from the
            // parameters is set.
            rb2Lager.Visible = bModulLagerBasis ? true : false;
            rb2CC_Kiew.Visible = bModulCC_Kiew ? true : false;

            uDropDownBtnZA.Text = "Zahlungsarten: Alle";
            uDropDownBtnChip.Text = "Chip-Selektionen";

            //Auswahl 3
            ucb3Kassenbon.Checked = true;
            ucb3Debit.Checked = true;
            ucb3Schankbediener.Checked = false;

            //Auswahl 4
            ucb4AlleKeine.Checked = true;
            ucb4BS.Checked = true;
            ucb4PE.Checked = true;
            ucb4EV.Checked = true;
            ucb4KU.Checked = true;
            ucb4AI.Checked = true;
            ucb4BR.Checked = true;
            ucb4SC.Checked = true;
            ucb4VW.Checked = true;
            ucb4FA.Checked = true;            
            ucb4UmsNeutral.Checked = true;
            ucb4NurPauschal.Checked = false;
            ucb4NurUmsNeutral.Checked = false;

            //Auswahl 5
            rb5chron.Checked = true;
            ucb5GrafBeil.Checked = false;
            ucb5kompWGgrupp.Checked = false;
            ucb5Diagramm.Checked = false;
            rbAusgabeBildschirm.Checked = true;
            // dblListMwSt is reloaded from help.MwSt_Saetze on every reset.
            dblListMwSt = help.MwSt_Saetze;

            tbChipGruppe.Text = string.Empty;
            tbChipBenutzerNr.Text = string.Empty;
            tbChipPersonalNr.Text = string.Empty;
            tbChipSerienNr.Text = string.Empty;
            tbChipPreisKat.Text = string.Empty;
            tbChipBenutzerKat.Text = string.Empty;
            tbChipKostenstelle.Text = string.Empty;
            ucbChipNurAufwertungen.Checked = false;
            ucbChipNurAbbuchungen.Checked = false;
            ucbChipNurGeloeschte.Checked = false;
            ucbChipNurNichtAbbuchen.Checked = false;
            ucbChipNurAbbuchen.Checked = false;
            ucbChipAusgabeArtikel.Checked = false;
            ucbChipAusgabeChip.Checked = false;
            ucbChipAndere_ZA_beruecksichtigen.Checked = false;

            // Kompakt Artikel
            rbKompArtSortNr.Checked = true;
            // The default sort is number ascending, the same as sort code 0 in FilterLaden.
            btnKompArtSort.Text = "Aufsteigend";
            ucbKompArtWE.Checked = false;
            ucbKompArtEK.Checked = false;
            ucbKompArtMengentabelle.Checked = false;
            ucbKompArtZugeordneteArtikel.Checked = false;
            ucbKompArtAlleArtikel.Checked = false;

            // Kompakt WG - Nur Summen
            ucbKompWG_NurSummen_WE.Checked = false;
            ucbKompWG_NurSummen_EK.Checked = false;

            //Titel
            tbTitel.Text = string.Empty;

            //Umrechnung DropDownBtnMotive-, DropDownBtnLager- in Listeneinträge
            uDropDownBtnMotive_ClosedUp(this.uDropDownBtnMotive, new EventArgs());
            // The handlers are replayed here as in FilterLaden, so derived state matches the
            // default list selections.
            uDropDownBtnLager_ClosedUp(uDropDownBtnLager, new EventArgs());
            uDropDownBtnRgArten_ClosedUp(uDropDownBtnRgArten, new EventArgs());
            uDropDownBtnZA_ClosedUp(uDropDownBtnZA, new EventArgs());
            uDropDownBtnChip_ClosedUp(uDropDownBtnChip, new EventArgs());
            uDropDownBtn5kompArt_ClosedUp(uDropDownBtn5kompArt, new EventArgs());
            uDropDownBtn5kompWG_NurSummen_ClosedUp(uDropDownBtn5kompWG_NurSummen, new EventArgs());

            // The Auswahl 2 group is re-enabled and rb2_CheckedChanged is replayed for
            // rb2AlleBons. iKorr is then zeroed, so later resets skip this block until it is set
            // again.
            if (iKorr > 0) //Korrespondenzkasse wird gemacht, bevor neue SQL-Suche gestartet wird
            {
                uGroupBoxAuswahl2.Enabled = true;
                rb2_CheckedChanged(rb2AlleBons, new EventArgs());
                ulblKorr.Visible = false;
                iKorr = 0;
            }

            //Gruppierung
            ResetGruppierung();

            //Abverkauf nur anzeitgen wenn Korrespondenzkasse nicht möglich. (z.B. Kellnerkasse)
            rb2Abverkauf.Visible = !bKorrMoeglich;

            // Ausgabe_Status_Reset runs last, after every control holds its default.
            Ausgabe_Status_Reset();
        }


        //Info Zeitformat

        private void infoEingabeformatToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The info form is created on first use and kept in frmInfoFormat, so later clicks
            // show the same instance as a modal dialog.
            if (frmInfoFormat == null) frmInfoFormat = new formZENLAVIOinfoFormat();
            frmInfoFormat.ShowDialog();
        }


        //Enter markiert den vollständigen Inhalt der Editorenfelder

        private void udtZeitVon_Enter(object sender, EventArgs e)
        {
            // Selecting all on entry lets a typed time replace the whole content instead of being
            // inserted into it.
            udtZeitVon.SelectAll();
        }

        private void udtZeitBis_Enter(object sender, EventArgs e)
        {
            // The end time editor gets the same select-all behaviour as the start time editor.
            udtZeitBis.SelectAll();
        }
    }
}
