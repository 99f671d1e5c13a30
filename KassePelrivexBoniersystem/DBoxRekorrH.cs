using Klik.Windows.Forms.SizeLib.v3;
using KassePelrivexBoniersystem.Forms;
using PelrivexBaseLibrary;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Security.Permissions;
using System.Text;
using System.Windows.Forms;

namespace KassePelrivexBoniersystem
{
    public partial class DBoxRekorrH : Form
    {
        bool showNurZimmer, showRgAendern, showListe, showZADatumAendern, showStorno, showNurGastNr, showKartei, showNurTinr; 
        DateTime datumVon, datumBis, aktDatum;
        string bediener;
        TextBoxBase aktTextbox = null;
        public bool isShown = false;
        private double scaleFont = 0d, scaleY = 0d, scaleX = 0d;
        public bool isScaled = false;
        PelrivexKasseDevice _MKD;
        Color vglColor;
        bool isClosingOK = false;
        private frmRekorrKriterienH criteria;
        private bool swRgWg = false;
        private string rgwg = "000";
        private bool swZaart = false;
        private string zaart = string.Empty;
        private bool swRKSV = false;
        private bool swOffline = false;
        KassePelrivexBoniersystem.Forms.frmShowAdresseH adresse;
        private Size vglSizeLst = new Size();
        private bool isLstSizeChanged = false;
        private static int aktZeile = -1;

        public DBoxRekorrH()
        {
            InitializeComponent();
        }
        public void SetResizerToDisabled()
        {
        }

        public DBoxRekorrH(PelrivexKasseDevice mkd)
        {
            try
            {
                InitializeComponent();
                _MKD = mkd;
                _MKD.KasseDaten.FormBringToFront = this;
                this.Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);
                this.BackColor = clsVariablen.FormBackColor;

                isScaled = false;
                aktZeile = -1;
                SetConfig(mkd.KasseDaten.Daten2);
                mskDatumVon.Text = datumVon.ToShortDateString();
                mskDatumBis.Text = datumBis.ToShortDateString();
                dtPVon.Value = datumVon;
                dtPBis.Value = datumBis;
                chkNurReAnz.Text = "Nur Re. von Bed. " + bediener + " anzeigen";
                chkNurReAnz.Checked = true;

                if (showNurZimmer)
                {
                    chkNurZimmer.Visible = true;
                    mskZimmer.Visible = true;
                }
                else
                {
                    chkNurZimmer.Visible = false;
                    mskZimmer.Visible = false;
                }

                if (showNurGastNr)
                {
                    chkNurGast.Visible = true;
                    mskNurGast.Visible = true;
                }
                else
                {
                    chkNurGast.Visible = false;
                    mskNurGast.Visible = false;
                    mskNurGast.Text = string.Empty;
                    chkNurGast.Checked = false;
                }

                if (showListe)
                    btnListe.Visible = true;
                else
                    btnListe.Visible = false;

                if (showRgAendern)
                    btnReAendern.Visible = true;
                else
                    btnReAendern.Visible = false;

                if (showZADatumAendern)
                    btnZaDatAendern.Visible = true;
                else
                    btnZaDatAendern.Visible = false;

                if (showStorno)
                    btnRgStorno.Visible = true;
                else
                    btnRgStorno.Visible = false;

                if (showKartei)
                    btnKartei.Visible = true;
                else
                    btnKartei.Visible = false;

                if (clsVariablen.schweiz)
                    btnKomma.Text = ".";

                vglColor = lstRekorr.BackColor;
                System.Windows.Forms.ToolTip ToolTip1 = new System.Windows.Forms.ToolTip();
                ToolTip1.SetToolTip(this.btnListevergr, "Liste in der Breite vergrößern oder verkleinern");
            }
            catch (Exception err)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(err, "DboxRekorr", err.Message, "DboxRekorr-Konstruktor"));
            }
        }

        private void keyboardhook_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {

        }

        private void EnableUpDownButtons()
        {
            btnUp.Enabled = true;
            btnDown.Enabled = true;
            btnPageDown.Enabled = true;
            btnPageUp.Enabled = true;
            btnHome.Enabled = true;
            btnEnd.Enabled = true;
            pnButtons.Enabled = true;
            btnAnzg.Enabled = true;
        }
        private void DisableUpDownButtons()
        {
            btnUp.Enabled = false;
            btnDown.Enabled = false;
            btnPageDown.Enabled = false;
            btnPageUp.Enabled = false;
            btnHome.Enabled = false;
            btnEnd.Enabled = false;
            pnButtons.Enabled = false;
            pnButtons.Enabled = false;
        }

        public void FillListWithData(PelrivexKasseDaten daten)
        {
            try
            {
                EnableUpDownButtons();

                lstRekorr.BeginUpdate();
                lstRekorr.SuspendLayout();
                lstRekorr.Items.Clear();
                lstRekorr.Columns[2].TextAlign = HorizontalAlignment.Right;
                lstRekorr.Columns[4].TextAlign = HorizontalAlignment.Right;
                lstRekorr.Columns[5].TextAlign = HorizontalAlignment.Right;
                foreach (string rec in daten.KasseList)
                {
                    string[] rekorr = rec.Split('|');
                    ListViewItem lstItem = new ListViewItem(clsHelpFunc.GetDateFromString(rekorr[0]).ToShortDateString());

                    string hour = rekorr[2].Substring(0, 2);
                    string minute = rekorr[2].Substring(2, 2);
                    lstItem.SubItems.Add(hour + ":" + minute);

                    int rgNr = Int32.Parse(rekorr[1].Trim());
                    lstItem.SubItems.Add(rgNr.ToString());

                    // Ohne Komma übernehmen.
                    string bedCom = Int32.Parse(rekorr[3].Trim()).ToString() + "/" + Int32.Parse(rekorr[4].Trim()).ToString();
                    lstItem.SubItems.Add(bedCom);

                    //Kommastellen immer einblenden.
                    Decimal brutBetrag = Decimal.Parse(rekorr[5].Trim());
                    brutBetrag = brutBetrag / 100;
                    lstItem.SubItems.Add(string.Format("{0:f2}", brutBetrag));

                    double bezahlt = (double.Parse(rekorr[7].Trim()) / 100);

                    string strBezahlt;
                    if (rekorr[6].Trim() == "-")
                    {
                        strBezahlt = "-" + string.Format("{0:f2}", bezahlt);
                    }
                    else
                    {
                        strBezahlt = "+" + string.Format("{0:f2}", bezahlt); ;
                    }
                    lstItem.SubItems.Add(strBezahlt);

                    lstItem.SubItems.Add(rekorr[11].Trim());

                    if (string.IsNullOrEmpty(rekorr[12].Trim())) // Feld4-6 der Adrstat
                    {
                        StringBuilder _txt = new StringBuilder();
                        _txt.Append(rekorr[8].Trim());
                        if (!string.IsNullOrEmpty(rekorr[9].Trim()))
                        {
                            _txt.Append("\\" + rekorr[9].Trim());
                        }

                        if (!string.IsNullOrEmpty(rekorr[10].Trim()))
                        {
                            _txt.Append("\\" + rekorr[10].Trim());
                        }

                        lstItem.SubItems.Add(_txt.ToString());
                    }
                    else
                    {
                        lstItem.SubItems.Add(rekorr[12].Trim()); // ZaArt aus txt-Feld
                    }

                    if (!string.IsNullOrEmpty(rekorr[13].Trim()))
                    {
                        if (Int32.Parse(rekorr[13].Trim()) > 0)
                            lstItem.SubItems.Add(clsHelpFunc.GetDateFromString(rekorr[13]).ToShortDateString());
                        else
                            lstItem.SubItems.Add(string.Empty);
                    }
                    else
                        lstItem.SubItems.Add(string.Empty);
                    lstItem.SubItems.Add(rekorr[14].Trim());
                    lstRekorr.Items.Add(lstItem);
                }
                ZeileSelection();
                mskDatumVon.Focus();
                mskDatumVon.SelectionStart = 0;
                mskDatumVon.Select(0, mskDatumVon.Text.Length);
                lstRekorr.ResumeLayout(false);
                lstRekorr.PerformLayout();
                lstRekorr.EndUpdate();
            }
            catch (Exception err)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(err, "FillListWithData", err.Message, "DboxRekorr-Konstruktor"));
            }
        }

        public void ShowAdresseDialog()
        {
            adresse = new KassePelrivexBoniersystem.Forms.frmShowAdresseH(_MKD);
            adresse.ShowDialog();
        }

        public void ShowDboxZDat()
        {
            KassePelrivexBoniersystem.Forms.frmShowDboxZDatH dbZDat = new KassePelrivexBoniersystem.Forms.frmShowDboxZDatH(_MKD);
            dbZDat.ShowDialog();
        }

        public void RefreshDBoxAdresse()
        {
            if (adresse != null)
            {
                adresse.RefreshAdresse(_MKD.KasseDaten.Daten2);
            }
        }
        public void SetFocusAdresse()
        {
            if (adresse != null)
            {
                adresse.Refresh();
                adresse.BringToFront();
                adresse.SetAnredeFocus();
            }
        }

        private string GetSwitsches()
        {
            string _trenner = "|";
            string _swsString = string.Empty;
            //1
            if (chkNurReAnz.Checked)
            {
                _swsString = "1" + _trenner;
            }
            else
                _swsString = "0" + _trenner;
            //2
            if (chkNurOffenePAnz.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;
            //3
            if (chkNurUeAnz.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //4
            if (chkNurStoAnz.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //5 
            if (chkInterneKonten.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //6
            if (chkNurZimmer.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //7
            if (chkNurGast.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //8 
            if (chkReSuchen.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //9
            if (chkNurGaeste.Checked)
                _swsString = _swsString + "1" + _trenner;
            else
                _swsString = _swsString + "0" + _trenner;

            //10
            if (swRgWg) _swsString = _swsString + "1" + _trenner;
            else _swsString = _swsString + "0" + _trenner;
            //11
            if (chkNurTisch.Checked) _swsString = _swsString + "1" + _trenner;
            else _swsString = _swsString + "0" + _trenner;

            //12
            if (swZaart)
            {
                _swsString = _swsString + "1" + _trenner;
            }
            else
            {
                _swsString = _swsString + "0" + _trenner;
            };

            //13
            if (swRKSV) _swsString = _swsString + "1" + _trenner;
            else _swsString = _swsString + "0" + _trenner;

            //14
            if (swOffline) _swsString = _swsString + "1";
            else _swsString = _swsString + "0";

            return _swsString;
        }

        public void RetourDat()
        {
            datumVon = aktDatum;
            datumBis = aktDatum;
            dtPBis.Value = aktDatum;
            dtPVon.Value = aktDatum;
            mskDatumVon.Text = aktDatum.ToShortDateString();
            mskDatumBis.Text = aktDatum.ToShortDateString();
            mskDatumVon.Focus();
            mskDatumVon.SelectionStart = 0;
            mskDatumVon.Select(0, mskDatumVon.Text.Length);
        }

        private void SetConfig(string daten)
        {
            try
            {
                mskZimmer.Enabled = false;
                txtKartei.Enabled = false;
                btnKartei.Enabled = false;
                txtReSuchen.Enabled = false;
                mskNurGast.Enabled = false;
                txtNachTisch.Enabled = false;

                string[] del = daten.Split('|');

                char[] sw = del[0].ToCharArray();

                //sw1: nur Zimmer
                if (sw[0] == '1')
                {
                    showNurZimmer = true;
                }
                else
                {
                    showNurZimmer = false;
                }

                //sw2: Rg. ändern
                if (sw[1] == '1')
                {
                    showRgAendern = true;
                }
                else
                {
                    showRgAendern = false;
                }

                //sw3: Listenanzeige
                if (sw[2] == '1')
                {
                    showListe = true;

                }
                else
                {
                    showListe = false;
                }

                //sw4: zahlungsdatum ändern
                if (sw[3] == '1')
                {
                    showZADatumAendern = true;
                }
                else
                {
                    showZADatumAendern = false;
                };

                //sw5: Stornieren/Stornierung rückgängig machen von Rechnungssätzen ändern
                if (sw[4] == '1')
                    showStorno = true;
                else
                    showStorno = false;

                //sw6: ist zusätzlich zum Feld Zimmernummer auch ein Feld für die Gastnummer sichtbar
                if (sw[5] == '1')
                    showNurGastNr = true;
                else
                    showNurGastNr = false;

                //sw7: wird im Listfenster auch die Gästekartei sichtbar
                if (sw[6] == '1')
                    showKartei = true;
                else
                    showKartei = false;

                //Datum der Datenbasis
                datumVon = clsHelpFunc.GetDateFromString(del[1].Trim());
                aktDatum = datumVon;
                datumBis = datumVon;

                bediener = del[2].Trim();
            }
            catch (Exception err)
            {
                WriteLog.OnLogFileEvent(new object(), new LogFileArgs(err, "SetConfig", err.Message, "DboxRekorr"));
            }
        }

        #region Tastenfeld-Button-Methoden
        private void btn1_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("1");
        }

        private void btn2_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("2");
        }

        private void btn3_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("3");
        }

        private void btn4_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("4");
        }

        private void btn5_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();
            SendKeys.Send("5");
        }

        private void btn6_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("6");
        }

        private void btn7_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("7");
        }

        private void btn8_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("8");
        }
        private void btn9_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();

            SendKeys.Send("9");
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
            {
                aktTextbox.Focus();
                aktTextbox.Text = string.Empty;
            }
        }

        #endregion Tastenfeld-Button-Methoden

        #region Checkbox-Methoden
        private void checkBox4_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void checkBox6_CheckedChanged(object sender, EventArgs e)
        {
            DisEnTextEingabe(txtKartei, chkNurGaeste.Checked);
            btnKartei.Enabled = chkNurGaeste.Checked;
            if (chkNurGaeste.Checked)
            {
                chkNurZimmer.Checked = false;
                chkNurGast.Checked = false;
            }
            else
            {
                KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(),_MKD.WS);
            }
        }


        private void checkBox7_CheckedChanged(object sender, EventArgs e)
        {
            DisEnTextEingabe(txtReSuchen, chkReSuchen.Checked);

            if (!chkReSuchen.Checked)
            {
                KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
            }
        }
        #endregion Checkbox-Methoden

        private void btnAdrAendern_Click(object sender, EventArgs e)
        {
            int zeile = 0;
            if (lstRekorr.SelectedItems.Count > 0)
            {
                ListViewItem lstItem = lstRekorr.SelectedItems[0];
                zeile = lstItem.Index + 1;
                aktZeile = lstItem.Index;
            }
            else
            {
                MessageBox.Show("Es wurde keine Rechnung ausgewählt!", "Meldung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            KassePelrivexFilePCOM.WriteKasseFile("ADRESSE", string.Format("{0:D2}", zeile), _MKD.WS);
        }

        private void btnAnzg_Click(object sender, EventArgs e)
        {
            DisableUpDownButtons();

            KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("C", _MKD.WS);
            isClosingOK = true;
            this.Close();
        }

        private void btnReAendern_Click(object sender, EventArgs e)
        {
            int zeile = 0;
            if (lstRekorr.SelectedItems.Count > 0)
            {
                ListViewItem lstItem = lstRekorr.SelectedItems[0];
                zeile = lstItem.Index + 1;
                aktZeile = lstItem.Index;
            }
            else
            {
                MessageBox.Show("Es wurde keine Rechnung ausgewählt!", "Meldung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            //Liste muss unbedingt aktuell sein. Sonst kann es zu falschen Zeilenauswahlen durch (Ver-)Schiebungen der Liste 
            //durch sperrende Rechnungen kommen. 
            KassePelrivexFilePCOM.WriteKasseFile("AENDERN", string.Format("{0:D2}", zeile), _MKD.WS);
            isClosingOK = true;
            this.Close();
        }

        private void btnReAusgeben_Click(object sender, EventArgs e)
        {
            try
            {
                int zeile = 0;
                bool isStorno = false;
                if (lstRekorr.SelectedItems.Count > 0)
                {
                    ListViewItem lstItem = lstRekorr.SelectedItems[0];
                    zeile = lstRekorr.SelectedItems[0].Index + 1;
                    aktZeile = zeile - 1;
                    if (Int32.Parse(lstItem.SubItems[9].Text) > 0)
                    {
                        isStorno = true;
                    }

                }
                else
                {
                    MessageBox.Show("Es wurde keine Rechnung ausgewählt!", "Meldung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                frmAusgabeRekorrH frmAusgRekorr = new frmAusgabeRekorrH(isStorno, zeile, _MKD.WS, GetUebergabeString());
                frmAusgRekorr.ShowDialog();
                KassePelrivexFilePCOM.WriteKasseFile("REFRESH", GetUebergabeString(), _MKD.WS);
            }
            catch
            { }
        }

        private void btnFirst_Click(object sender, EventArgs e)
        {
            DisableUpDownButtons();
            KassePelrivexFilePCOM.WriteKasseFile("HOME", GetUebergabeString(), _MKD.WS);
        }

        private string GetUebergabeString()
        {
            string _komma = ",";
            char _charKomma = ',';
            if (clsVariablen.schweiz)
            {
                _komma = ".";
                _charKomma = '.';
            }
            else
            {
                _komma = ",";
                _charKomma = ',';
            };
            int zimmer, reSuche;
            string strZimmer = string.Empty;
            if (mskZimmer.Text.Length > 0)
            {

                if (mskZimmer.Text.Contains(_komma))
                {
                    if (mskZimmer.Text.LastIndexOf(_charKomma) == mskZimmer.Text.Length - 1)
                    {
                        mskZimmer.Text = mskZimmer.Text + "1"; 
                    }
                    else
                    {
                        int n; 
                        string _letzteZahl = mskZimmer.Text.Substring(mskZimmer.Text.LastIndexOf(_charKomma) + 1, 1);
                        if (_letzteZahl == "0")
                        {
                            if (clsVariablen.schweiz)
                                mskZimmer.Text = mskZimmer.Text.Replace(".0", ".1");
                            else
                                mskZimmer.Text = mskZimmer.Text.Replace(",0", ",1");
                        }
                        else
                        {
                            if (!int.TryParse(_letzteZahl, out n))
                            {
                                if (clsVariablen.schweiz)
                                    mskZimmer.Text = mskZimmer.Text.Replace("." + _letzteZahl, ".1");
                                else
                                    mskZimmer.Text = mskZimmer.Text.Replace("," + _letzteZahl, ",1");
                            }
                        }
                    }
                }
                else
                {
                    if (clsVariablen.schweiz)
                    {
                        strZimmer = mskZimmer.Text + ".0";
                    }
                    else
                    {
                        strZimmer = mskZimmer.Text + ",0";
                    }

                }

                if (!(strZimmer.Length > 0))
                {
                    strZimmer = mskZimmer.Text;
                }
                zimmer = (int)(double.Parse(strZimmer) * 10);
            }
            else
            {
                zimmer = 0;
            }
            if (txtReSuchen.Text.Length > 0)
            {
                reSuche = Int32.Parse(txtReSuchen.Text);
            }
            else
                reSuche = 0;
            string datVon = "000000";
            string datBis = "000000";
            if (CheckDate(mskDatumVon.Text))
            {
                datVon = GetDate(GetDateFromString(mskDatumVon.Text));
                mskDatumVon.Text = GetDateFromString(mskDatumVon.Text).ToShortDateString();
            }
            if (CheckDate(mskDatumBis.Text))
            {
                datBis = GetDate(GetDateFromString(mskDatumBis.Text));
                mskDatumBis.Text = GetDateFromString(mskDatumBis.Text).ToShortDateString();
            }

            string strZi = string.Format("{0:D5}", zimmer);
            string strReSu = string.Format("{0:D10}", reSuche);
            string kartei = txtKartei.Text.Trim();
            string strGast = mskNurGast.Text.Trim();
            string nachTisch = txtNachTisch.Text.Trim().PadLeft(14, '0');
            //  0 | 1 |   2 | 3 |   4 |    5 |  6 |  7 |  8 |  9 
            //sws|zi|gast|res|kart|rgwg|nTi|vda|bda|zaa
            return this.GetSwitsches() + "|" + strZi + "|" + strGast + "|" + strReSu + "|" + kartei + "|" + rgwg + "|" + nachTisch
                + "|" + datVon + "|" + datBis + "|" + zaart;
        }

        private bool CheckDate(string date)
        {
            DateTime outDate;
            return DateTime.TryParse(date, out outDate);
        }

        private DateTime GetDateFromString(string data)
        {
            try
            {
                return DateTime.Parse(data);
            }
            catch
            {
                return DateTime.Now;
            }
        }
        private string GetDate(DateTime d)
        {
            int jahr = d.Year - 2000;
            int monat = d.Month;
            int tag = d.Day;
            return string.Format("{0:d2}",jahr) +string.Format("{0:d2}",monat) +string.Format("{0:d2}",tag) ;
        }

        private void btnUp_Click(object sender, EventArgs e)
        {
            DisableUpDownButtons();

            KassePelrivexFilePCOM.WriteKasseFile("UP", GetUebergabeString(), _MKD.WS);
        }

        private void btnPageUp_Click(object sender, EventArgs e)
        {
            DisableUpDownButtons();

            KassePelrivexFilePCOM.WriteKasseFile("BILDAUF", GetUebergabeString(), _MKD.WS);
        }

        private void btnPageDown_Click(object sender, EventArgs e)
        {
            //*****Bei 20 Einträgen in der Liste funktioniert die Übernahme von aktZeile nicht mehr. Bildschirmliste wird von 0-20 gebildet
            if (lstRekorr.Items.Count > 20)
            {
                DisableUpDownButtons();
                KassePelrivexFilePCOM.WriteKasseFile("BILDAB", GetUebergabeString(), _MKD.WS);
            }
            else
            {
                ZeileSelection();
            }
            
        }
        
        private void btnDown_Click(object sender, EventArgs e)
        {
            //*****Bei 20 Einträgen in der Liste funktioniert die Übernahme von aktZeile nicht mehr. Bildschirmliste wird von 0-20 gebildet
            if (lstRekorr.Items.Count > 20)
            {
                DisableUpDownButtons();

                KassePelrivexFilePCOM.WriteKasseFile("DOWN", GetUebergabeString(), _MKD.WS);
                
            }
            else
                ZeileSelection();
        }

        private void btnEnd_Click(object sender, EventArgs e)
        {
            //*****Bei 20 Einträgen in der Liste funktioniert die Übernahme von aktZeile nicht mehr. Bildschirmliste wird von 0-20 gebildet
            if (lstRekorr.Items.Count > 20)
            {
                DisableUpDownButtons();
                KassePelrivexFilePCOM.WriteKasseFile("END", GetUebergabeString(), _MKD.WS);
            }
            else
            {
                ZeileSelection();
            }
           
        }

        private void chkNurZimmer_CheckedChanged(object sender, EventArgs e)
        {
            if (chkNurZimmer.Checked)
            {
                mskZimmer.Text = string.Empty;
                mskZimmer.Enabled = true;
                mskZimmer.Focus();
                chkNurGaeste.Checked = false;
                chkNurGast.Checked = false;
                chkNurTisch.Checked = false;
            }
            else
            {
                mskZimmer.Text = string.Empty;
                mskZimmer.Enabled = false;
                KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
            }
        }

        private void DisEnTextEingabe(TextBox txt, bool check)
        {
            if (check)
            {
                txt.Enabled = true;
                txt.Text = string.Empty;
                txt.Focus();
            }
            else
            {
                txt.Enabled = false;
                txt.Text = string.Empty;
            }
        }

        private void txtKartei_TextChanged(object sender, EventArgs e)
        {
            if (txtKartei.Text.Length > 0)
            {
                if (txtKartei.Text.Contains(","))
                {
                    txtKartei.Text = txtKartei.Text.Remove(txtKartei.Text.Length - 1);
                    txtKartei.SelectionStart = txtKartei.Text.Length;
                }
                else
                {
                    txtKartei.SelectionStart = txtKartei.Text.Length;
                }
            }
        }

        private void txtZimmer_TextChanged(object sender, EventArgs e)
        {
            double result;
            if (!double.TryParse(mskZimmer.Text, out result))
            {
                mskZimmer.Text = string.Empty;
            }

        }

        private void txtReSuchen_TextChanged(object sender, EventArgs e)
        {
            if (txtReSuchen.Text.Length > 0)
            {
                int result;
                if (!int.TryParse(txtReSuchen.Text, out result) || txtReSuchen.Text.Contains(",") || txtReSuchen.Text.Contains("."))
                {
                    txtReSuchen.Text = txtReSuchen.Text.Remove(txtReSuchen.Text.Length - 1);
                    txtReSuchen.SelectionStart = txtReSuchen.Text.Length;
                }
            }
        }

        private void chkInterneKonten_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
        }

        private void chkNurUeAnz_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
        }

        private void chkNurOffenePAnz_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
        }

        private void chkNurReAnz_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
        }

        private void chkNurStoAnz_Click(object sender, EventArgs e)
        {
            KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
        }


        private void txtZimmer_Enter(object sender, EventArgs e)
        {
            aktTextbox = (TextBox)sender;
        }

        private void txtKartei_Enter(object sender, EventArgs e)
        {
            aktTextbox = (TextBox)sender;
        }
        
        private void txtReSuchen_Enter(object sender, EventArgs e)
        {
            aktTextbox = (TextBox)sender;
        }

        private void dtPVon_ValueChanged(object sender, EventArgs e)
        {
            datumVon = dtPVon.Value;
        }

        private void dtPBis_ValueChanged(object sender, EventArgs e)
        {
            datumBis = dtPBis.Value;
        }

        private void btn0_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();
            SendKeys.Send("0");
        }

        private void btnKomma_Click(object sender, EventArgs e)
        {
            if (aktTextbox != null)
                aktTextbox.Focus();
            SendKeys.Send(clsVariablen.schweiz ? "." : ",");
        }

        private void mskZimmer_MaskInputRejected(object sender, MaskInputRejectedEventArgs e)
        {
            mskZimmer.Text = string.Empty;
        }

        private void ZeileSelection()
        {
            if (lstRekorr.Items.Count > 0)
                if (aktZeile >= 0 && aktZeile < lstRekorr.Items.Count)
                    lstRekorr.Items[aktZeile].Selected = true;
                else
                    lstRekorr.Items[lstRekorr.Items.Count - 1].Selected = true;
            aktZeile = -1;
        }

        private void txtReSuchen_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        private void txtReSuchen_Validated(object sender, EventArgs e)
        {
        }

        private void btnKartei_Click(object sender, EventArgs e)
        {
            SetAktRekorrIndex();
            KassePelrivexFilePCOM.WriteKasseFile("GADISP", txtKartei.Text.Trim(), _MKD.WS);
        }

        public void RefreshGaKurz(string text)
        {
            txtKartei.Text = text;
            ZeileSelection();
        }

        private void btnListe_Click(object sender, EventArgs e)
        {
            SetAktRekorrIndex();
            KassePelrivexBoniersystem.Forms.frmAusgabeRekorrH frmAusgRekorr = new KassePelrivexBoniersystem.Forms.frmAusgabeRekorrH(GetUebergabeString(), _MKD.WS);
            frmAusgRekorr.ShowDialog();
            KassePelrivexFilePCOM.WriteKasseFile("REFRESH", GetUebergabeString(), _MKD.WS);
        }

        private void SetAktRekorrIndex()
        {
            if (lstRekorr.SelectedItems.Count > 0)
            {
                ListViewItem lstItem = lstRekorr.SelectedItems[0];
                aktZeile = lstItem.Index;
            }
        }

        private void btnZaDatAendern_Click(object sender, EventArgs e)
        {
            int zeile = 0;
            if (lstRekorr.SelectedItems.Count > 0)
            {
                zeile = lstRekorr.SelectedItems[0].Index + 1;
                aktZeile = zeile - 1;
            }
            else
            {
                MessageBox.Show("Es wurde keine Rechnung ausgewählt!", "Meldung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            KassePelrivexFilePCOM.WriteKasseFile("ZDAT", string.Format("{0:D2}", zeile), _MKD.WS);
        }

        private void DBoxRekorr_Load(object sender, EventArgs e)
        {
            if (!isScaled)
            {
                for (int i = 0; i < lstRekorr.Columns.Count - 3; i++)
                {
                    lstRekorr.Columns[i].Width = (int)(lstRekorr.Columns[i].Width * clsVariablen.XScale);
                    isScaled = true;
                }
            }

            if (clsVariablen.isSBModus)
            {
                chkNurTisch.Text = "nur Kontonummer";
                chkNurGaeste.Text = "nur Kunde";
                chkNurGast.Text = "nur Kundennr.";
                lstRekorr.Columns[4].Text = "Konto";
            }
            else
            {
                chkNurGaeste.Text = "nur Gast";
                chkNurGast.Text = "nur Gastnr.";
                chkNurTisch.Text = "nur Tischnummer";
                lstRekorr.Columns[4].Text = "Tisch";
            }
            
        }

        private void DBoxRekorr_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!isClosingOK)
            {
                e.Cancel = true;
                isClosingOK = false;
            }
            else
            {
                if (adresse != null)
                {
                    adresse.Close();
                }
                isShown = false;
            }
        }

        private void btnRgStorno_Click(object sender, EventArgs e)
        {
            int zeile = 0;
            if (lstRekorr.SelectedItems.Count > 0)
            {
                ListViewItem lstItem = lstRekorr.SelectedItems[0];
                zeile = lstItem.Index + 1;
                aktZeile = lstItem.Index;
            }
            else
            {
                MessageBox.Show("Es wurde keine Rechnung ausgewählt!", "Meldung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            //Liste muss unbedingt aktuell sein. Sonst kann es zu falschen Zeilenauswahlen durch (Ver-)Schiebungen der Liste 
            //durch sperrende Rechnungen kommen. 
            KassePelrivexFilePCOM.WriteKasseFile("STORNO", string.Format("{0:D2}", zeile), _MKD.WS);
            isClosingOK = true;
            this.Close();
        }

        private void DBoxRekorr_Shown(object sender, EventArgs e)
        {
            if (_MKD.KasseDaten.Vollbild)
                this.WindowState = FormWindowState.Maximized;
            else
                this.WindowState = FormWindowState.Normal;
            this.Location = new Point(_MKD.KasseDaten.Xpos, _MKD.KasseDaten.Ypos);
            isShown = true;
            isClosingOK = false;
            EnableUpDownButtons();
            mskDatumVon.Focus();
            mskDatumVon.SelectionStart = 0;
            mskDatumVon.Select(0, mskDatumVon.Text.Length);
            this.BringToFront();
            this.lstRekorr.BringToFront();
        }

        private void slResizer1_AfterResize(object sender, AfterResizeEventArgs e)
        {
            //Ermitteln der Skalierungsfaktoren.
            scaleX = e.XScale;
            scaleY = e.YScale;
            scaleFont = e.FontScale;
        }

        private void lstRekorr_DoubleClick(object sender, EventArgs e)
        {
            btnReAendern_Click(sender, new EventArgs());
        }

        private void mskDatumVon_Enter(object sender, EventArgs e)
        {
            aktTextbox = (TextBoxBase)sender;
        }

        private void txtNachTisch_Enter(object sender, EventArgs e)
        {
            aktTextbox = (TextBox)sender;
        }

        private void mskDatumVon_Click(object sender, EventArgs e)
        {
            MaskedTextBox msk = (MaskedTextBox)sender;
            msk.Focus();
            msk.SelectionStart = 0;
            msk.Select(0, msk.Text.Length);
        }
        private void chkNurGast_CheckedChanged(object sender, EventArgs e)
        {
            if (chkNurGast.Checked)
            {
                mskNurGast.Text = string.Empty;
                mskNurGast.Enabled = true;
                mskNurGast.Focus();
                chkNurZimmer.Checked = false;
                chkNurGaeste.Checked = false;
                chkNurTisch.Checked = false;
            }
            else
            {
                mskNurGast.Text = string.Empty;
                mskNurGast.Enabled = false;
                KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
            }
        }

        private void mskNurGast_Enter(object sender, EventArgs e)
        {
            aktTextbox = (TextBoxBase)sender;
        }

        private void mskNurGast_TextChanged(object sender, EventArgs e)
        {

        }

        public void RefreshZaart(string zaart)
        {
            try
            {
                if (criteria != null) criteria.RefreshZaart(zaart);                
            }
            catch (Exception ex)
            {
                clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
            }

        }

        private void button1_Click(object sender, EventArgs e)
        {
            try
            {
                int wg; 
                if (int.TryParse(rgwg, out wg))
                {

                }
                criteria = new frmRekorrKriterienH(_MKD, wg, zaart);
                criteria.ShowDialog();
                swRgWg = criteria.SwRgWg;
                rgwg = string.Format("{0:D3}",criteria.Wg);
                swZaart = criteria.SwZa;
                zaart = criteria.Zaart;
                swRKSV = criteria.SwRksv;
                swOffline = criteria.SwOffline;
            }
            catch (Exception ex)
            {
                clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
            }
        }

        private void button1_Click_1(object sender, EventArgs e)
        {
            if (!isLstSizeChanged)
            {
                btnListevergr.Text = "Liste verkl.";
                btnListevergr.BackColor = Color.Red;
                vglSizeLst = lstRekorr.Size;
                lstRekorr.Size = new Size(this.Size.Width - 5, lstRekorr.Size.Height);
                isLstSizeChanged = true;
            }
            else
            {
                btnListevergr.Text = "Liste vergr.";
                btnListevergr.BackColor = btnReAendern.BackColor;
                isLstSizeChanged = false;
                lstRekorr.Size = vglSizeLst;
            }
        }

        private void chkNurTisch_CheckedChanged(object sender, EventArgs e)
        {
            if (chkNurTisch.Checked)
            {
                txtNachTisch.Text = "0";
                txtNachTisch.Enabled = true;
                txtNachTisch.Focus();
                chkNurZimmer.Checked = false;
                chkNurGaeste.Checked = false;
                chkNurGast.Checked = false;
            }
            else
            {
                txtNachTisch.Text = string.Empty;
                txtNachTisch.Enabled = false;
                KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
            }
        }
        public void ShowDboxZaDisp()
        {
            try
            {
                DboxZlDispH dbZaDisp = new DboxZlDispH(_MKD, true);
                dbZaDisp.ShowDialog();
            }
            catch (Exception ex)
            {
	            clsLogException log = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("ShowDboxZaDisp " + ex.Message);
            }
        }

        private void mskDatumVon_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                KassePelrivexFilePCOM.WriteKasseFile("ANZEIGEN", GetUebergabeString(), _MKD.WS);
            }
        }
        public void StartProg(string befehl)
        {
            clsVariablen.SqlHandler.FormHauptmaske = this;
        }

        public void EndeProg(string befehl)
        {
        }

        private void chkInterneKonten_CheckedChanged(object sender, EventArgs e)
        {

        }


    }
}
